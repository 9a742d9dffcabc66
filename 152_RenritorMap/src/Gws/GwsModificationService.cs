/*
 * Applies one data store's feature edits to the drawing. UpdateFeature and DeleteFeature each open
 * a GwsTransactionContext and find the feature's entities by class name, id and connection. They
 * hand those entities to an updater chosen by feature class type and commit only when no step
 * throws. UpdateFeature keeps the feature and its geometry in fields for the length of the call.
 * ReBuildEntityInternal draws from those fields rather than from a geometry parameter, so it works
 * only while such a call is in progress. Rebuilt entities get an extended data head from
 * GwsXDataHandler, then a ring index and, for polygons, handle links between the outer ring and
 * its holes.
 */
using System;
using System.Collections.Generic;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Renritor.Data;
using Renritor.GeometryConverter.API;
using Renritor.GeometryConverter.Factory;
using Renritor.Graphic;
using Renritor.Map.MapServices.ModificationService;

namespace Renritor.Map.Gws
{
    /// <summary>
    /// Writes the edits of one data store's features into the drawing: each edited feature's entities
    /// (found by their extended data) are updated through the updater of its feature class type,
    /// rebuilt when their parts no longer match, or deleted.
    /// </summary>
    public class GwsModificationService
    {
        private readonly GwsInterface gwsInterface;
        private readonly GwsDataStoreConnection connection;
        /// <summary>
        /// Set only inside UpdateFeature and cleared in its finally block. ReBuildEntityInternal
        /// throws unless this holds the feature whose id it is given.
        /// </summary>
        private Feature currentFeature;
        /// <summary>
        /// The geometry a rebuild draws; it is null outside UpdateFeature.
        /// </summary>
        private Geometry currentGeometry;

        internal GwsModificationService(GwsInterface gwsInterface, GwsDataStoreConnection connection)
        {
            if (null == gwsInterface)
            {
                throw new ArgumentNullException("gwsInterface");
            }
            if (null == connection)
            {
                throw new ArgumentNullException("connection");
            }
            this.gwsInterface = gwsInterface;
            this.connection = connection;
        }

        /// <summary>The document of the drawing the service writes into.</summary>
        public Document WorkingDocument
        {
            // Looks the document up from the interface's database on every access instead of
            // caching it.
            get { return Application.DocumentManager.GetDocument(gwsInterface.Database); }
        }

        /// <summary>Writes the feature's edited geometry into its entities (drawing them when it has none).</summary>
        public void UpdateFeature(Feature feature, Geometry transformedGeometry)
        {
            if (null == feature)
            {
                throw new ArgumentNullException("feature");
            }
            // CommitTransaction below is reached only when no step throws, so a failed update
            // never commits.
            using (GwsTransactionContext context = new GwsTransactionContext(gwsInterface.Database))
            {
                // Must be set before any drawing starts, because ReBuildEntityInternal reads these
                // fields.
                currentFeature = feature;
                currentGeometry = transformedGeometry;
                try
                {
                    // Opened for write so the updater can change or erase the entities in place.
                    IList<Entity> entities = gwsInterface.FindFeatureEntities(context.GwsTransaction, feature.FeatureClass.Name, feature.FID, connection, OpenMode.ForWrite);
                    // A feature with no entities in the drawing is drawn from scratch instead of
                    // updated.
                    if (entities.Count == 0)
                    {
                        ReBuildEntityInternal(context, feature.FID, feature.FeatureClass);
                    }
                    else
                    {
                        GetUpdater(feature.FeatureClass.Type).UpdateEntity(context, entities, feature, transformedGeometry);
                    }
                    context.CommitTransaction();
                }
                finally
                {
                    // Cleared even when the update fails, so a later ReBuildEntityInternal call
                    // cannot draw stale geometry.
                    currentFeature = null;
                    currentGeometry = null;
                }
            }
        }

        /// <summary>Deletes the entities of a deleted feature.</summary>
        public void DeleteFeature(FeatureClass featureClass, long fid)
        {
            if (null == featureClass)
            {
                throw new ArgumentNullException("featureClass");
            }
            using (GwsTransactionContext context = new GwsTransactionContext(gwsInterface.Database))
            {
                IList<Entity> entities = gwsInterface.FindFeatureEntities(context.GwsTransaction, featureClass.Name, fid, connection, OpenMode.ForWrite);
                // When nothing is found there is nothing to delete, but the transaction is still
                // committed.
                if (entities.Count > 0)
                {
                    GetUpdater(featureClass.Type).DeleteEntity(context, entities, featureClass, fid);
                }
                context.CommitTransaction();
            }
        }

        /// <summary>Labels are drawn by one text; every other feature by entities whose extended data tell their kind.</summary>
        private GwsIDbEntityUpdater GetUpdater(FeatureClassType type)
        {
            // Every type other than Label goes to the collection updater. A fresh updater, bound
            // to this service, is made on each call.
            if (FeatureClassType.Label == type)
            {
                return new GwsDbLabelUpdater(this);
            }
            return new GwsDbCollectionUpdater(this);
        }

        /// <summary>
        /// Erasing needs the entity open for write, as UpdateFeature and DeleteFeature open the
        /// entities they find.
        /// </summary>
        internal void DeleteEntityInternal(GwsTransactionContext transactionContext, Entity entity, long fid)
        {
            if (null == entity)
            {
                throw new ArgumentNullException("entity");
            }
            entity.Erase();
        }

        /// <summary>
        /// Erases the entities in list order; a null entry throws after the entries before it are
        /// already erased.
        /// </summary>
        internal void DeleteEntityInternal(GwsTransactionContext transactionContext, IList<Entity> entities, long fid)
        {
            foreach (Entity entity in entities)
            {
                DeleteEntityInternal(transactionContext, entity, fid);
            }
        }

        /// <summary>
        /// Draws the feature being updated anew (one entity per line part or polygon ring, a point as a
        /// point, a label as a text) with its extended data, and tells that it is regenerated.
        /// </summary>
        internal void ReBuildEntityInternal(GwsTransactionContext transactionContext, long fid, FeatureClass featureClass)
        {
            // Refuses to draw without the state UpdateFeature sets. For example, a call for fid 12
            // while feature 7 is being updated throws.
            if (null == currentFeature || currentFeature.FID != fid || null == currentGeometry)
            {
                throw new GwsRegenerateGraphicsFailedException(string.Format("Feature {0} of {1} is not being updated, so it cannot be drawn.", fid, featureClass.Name));
            }
            // The application name has to be registered before extended data that begins with it
            // is attached.
            RegisterApplication(transactionContext);
            IConverter converter = GeometryConverterFactory.Instance.CreateConverter(GeometryConverterFactory.ConverterType.API_TO_AutoCAD);
            // Every new entity's extended data head comes from this one info, so all parts carry
            // the same id, class, type and connection.
            GwsRenritorFeatureInfo info = new GwsRenritorFeatureInfo(fid, featureClass.Name, connection, featureClass.Type.ToString(), featureClass.Name);
            // Multi geometries are split into their members so each line part or polygon gets its
            // own entity. A geometry of any other kind draws nothing and only raises the
            // regeneration notice.
            List<Polygon> polygons = new List<Polygon>();
            List<LineString> lines = new List<LineString>();
            if (currentGeometry is MultiPolygon)
            {
                polygons.AddRange((MultiPolygon)currentGeometry);
            }
            else if (currentGeometry is Polygon)
            {
                polygons.Add((Polygon)currentGeometry);
            }
            else if (currentGeometry is MultiLineString)
            {
                lines.AddRange((MultiLineString)currentGeometry);
            }
            else if (currentGeometry is LineString)
            {
                lines.Add((LineString)currentGeometry);
            }
            else if (currentGeometry is Renritor.Graphic.Point)
            {
                Renritor.Graphic.Point point = (Renritor.Graphic.Point)currentGeometry;
                Point3d position = new Point3d(point.X, point.Y, point.Z);
                // A label point becomes an MText at the position; any other point becomes a
                // reference to the block named after the feature class.
                Entity entity = FeatureClassType.Label == featureClass.Type
                    ? (Entity)new MText { Location = position }
                    : new BlockReference(position, SymbolBlock(transactionContext, featureClass.Name));
                // Points get the head only, without the ring index that line and polygon entities
                // carry.
                Append(transactionContext, entity, GwsXDataHandler.BuildXDataHead(info));
                // The text, rotation and position come from the feature's attributes as on any update.
                GetUpdater(featureClass.Type).UpdateEntity(transactionContext, new List<Entity> { entity }, currentFeature, currentGeometry);
            }
            foreach (LineString line in lines)
            {
                Entity entity = (Entity)converter.ConvertTo(line);
                ResultBuffer xdata = GwsXDataHandler.BuildXDataHead(info);
                // Line parts take ring index -1. Polygon rings use 0 for the outer ring and 1
                // upwards for holes.
                xdata.Add(new TypedValue((int)DxfCode.ExtendedDataInteger32, -1));
                Append(transactionContext, entity, xdata);
            }
            foreach (Polygon polygon in polygons)
            {
                Entity outer = (Entity)converter.ConvertTo(polygon);
                // The outer ring is appended without extended data first, because the holes need
                // its handle. Its own data can be written only once all hole handles exist.
                Append(transactionContext, outer, null);
                long outerId = outer.ObjectId.Handle.Value;
                List<string> holeIds = new List<string>();
                for (int i = 0; i < polygon.HolesCount; i++)
                {
                    Entity hole = (Entity)converter.ConvertTo(polygon.Holes[i]);
                    ResultBuffer xdata = GwsXDataHandler.BuildXDataHead(info);
                    // Hole i gets ring index i + 1 and then the outer ring's handle. For example,
                    // Holes[1] is stored with index 2 and points back to its polygon.
                    xdata.Add(new TypedValue((int)DxfCode.ExtendedDataInteger32, i + 1));
                    xdata.Add(new TypedValue((int)DxfCode.ExtendedDataAsciiString, outerId.ToString()));
                    Append(transactionContext, hole, xdata);
                    holeIds.Add(hole.ObjectId.Handle.Value.ToString());
                }
                // The outer ring's data is ring index 0, its own handle, the hole count, then each
                // hole's handle. A polygon with two holes gets 0, its handle, 2, and the two hole
                // handles.
                ResultBuffer outerData = GwsXDataHandler.BuildXDataHead(info);
                outerData.Add(new TypedValue((int)DxfCode.ExtendedDataInteger32, 0));
                outerData.Add(new TypedValue((int)DxfCode.ExtendedDataAsciiString, outerId.ToString()));
                outerData.Add(new TypedValue((int)DxfCode.ExtendedDataInteger32, holeIds.Count));
                foreach (string holeId in holeIds)
                {
                    outerData.Add(new TypedValue((int)DxfCode.ExtendedDataAsciiString, holeId));
                }
                outer.XData = outerData;
            }
            // Raised once for the rebuilt feature, after all of its entities exist.
            gwsInterface.OnRegeneratingFeatures(connection, new List<long> { fid });
        }

        /// <summary>The symbol block named after the feature class; an empty one is added when the drawing has none.</summary>
        private static ObjectId SymbolBlock(GwsTransactionContext transactionContext, string name)
        {
            // An existing block is returned as it is. Otherwise an empty block is added, so the
            // point is drawn as a reference to a block with no content.
            if (transactionContext.GwsBlockTable.Has(name))
            {
                return transactionContext.GwsBlockTable[name];
            }
            BlockTableRecord block = new BlockTableRecord();
            block.Name = name;
            ObjectId blockId = transactionContext.GwsBlockTable.Add(block);
            transactionContext.GwsTransaction.AddNewlyCreatedDBObject(block, true);
            return blockId;
        }

        private static void Append(GwsTransactionContext transactionContext, Entity entity, ResultBuffer xdata)
        {
            // The entity is added to the context's block table record and to the transaction
            // before its extended data is assigned.
            transactionContext.GwsBlockTableRecord.AppendEntity(entity);
            transactionContext.GwsTransaction.AddNewlyCreatedDBObject(entity, true);
            if (null != xdata)
            {
                entity.XData = xdata;
            }
        }

        /// <summary>Registers the application name of the features' extended data in the drawing.</summary>
        private static void RegisterApplication(GwsTransactionContext transactionContext)
        {
            RegAppTable table = (RegAppTable)transactionContext.GwsTransaction.GetObject(transactionContext.GwsDatabase.RegAppTableId, OpenMode.ForWrite);
            // Added only when the drawing lacks it; GwsXDataHandler heads every buffer it builds
            // with the same name.
            if (!table.Has("TB2008"))
            {
                RegAppTableRecord record = new RegAppTableRecord();
                record.Name = "TB2008";
                table.Add(record);
                transactionContext.GwsTransaction.AddNewlyCreatedDBObject(record, true);
            }
        }

        /// <summary>Gives the polyline the vertices, bulges, elevation and closure of the converted one.</summary>
        internal void UpdateLineStringEntity(Polyline target, Polyline source)
        {
            // A null entity on either side leaves the target unchanged.
            if (null == target || null == source)
            {
                return;
            }
            // Reset(false, 0) drops all old vertices, so the target ends with exactly the source's
            // vertex count rather than a mix of old and new.
            target.Reset(false, 0);
            for (int i = 0; i < source.NumberOfVertices; i++)
            {
                // Start and end widths are written as zero, so any widths the target had are lost.
                target.AddVertexAt(i, source.GetPoint2dAt(i), source.GetBulgeAt(i), 0, 0);
            }
            target.Elevation = source.Elevation;
            target.Closed = source.Closed;
        }

        /// <summary>Gives the 3D polyline the vertices and closure of the converted one.</summary>
        internal void UpdateLineString3dEntity(GwsTransactionContext transactionContext, Polyline3d target, Polyline3d source)
        {
            if (null == target || null == source)
            {
                return;
            }
            target.CopyFrom(source);
        }
    }
}
