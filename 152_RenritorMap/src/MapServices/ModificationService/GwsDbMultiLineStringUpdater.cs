/*
 * Updates the entities of a multi-line-string feature, with one polyline per member line string. A
 * plain LineString goes straight to the inherited single-line update. A MultiLineString whose
 * member count matches the entity count is applied pairwise, entity by member in order. A count
 * mismatch rebuilds all entities, and an empty or non-multi geometry deletes them.
 */
namespace Renritor.Map.MapServices.ModificationService
{
    using System.Collections.Generic;
    using System;
    using System.Runtime.CompilerServices;

    using Autodesk.AutoCAD.DatabaseServices;

    using Renritor.Data;
    using Renritor.Graphic;
    using Renritor.Map.Gws;

    public class GwsDbMultiLineStringUpdater : GwsDbLineStringUpdater
    {
        public GwsDbMultiLineStringUpdater(GwsModificationService modificationService)
            : base(modificationService)
        {
        }

        public override void UpdateEntity(GwsTransactionContext transactionContext,
                                          IList<Entity> entities,
                                          Feature feature,
                                          Geometry transformedGeometry)
        {
            MultiLineString multiLineString = null;
            IEnumerator<LineString> enumerator2;
            List<Entity> list;
            IEnumerator<Entity> enumerator;
            Entity entity;
            LineString current;
            enumerator = null;
            enumerator2 = null;
            current = null;
            entity = null;
            list = null;
            if (null == entities)
            {
                throw new ArgumentNullException("entities");
            }
            if (null == feature)
            {
                throw new ArgumentNullException("feature");
            }
            // This is an exact type comparison, so a subclass of LineString does not take this
            // branch; a null geometry throws at GetType.
            if (typeof (LineString) == transformedGeometry.GetType())
            {
                base.UpdateEntity(transactionContext, entities, feature, transformedGeometry);
            }
            else
            {
                multiLineString = transformedGeometry as MultiLineString;
                if (null != multiLineString && multiLineString.Count > 0)
                {
                    // Example: three entities for a two-member geometry cannot be paired, so they
                    // are deleted and rebuilt from the feature class rather than updated.
                    if (entities.Count != multiLineString.Count)
                    {
                        RebuildEntities(this.modService, transactionContext, entities, feature.FID, feature.FeatureClass);
                    }
                    else
                    {
                        enumerator = entities.GetEnumerator();
                        enumerator2 = multiLineString.GetEnumerator();
                        try
                        {
                            while (enumerator2.MoveNext())
                            {
                                current = enumerator2.Current;
                                // The counts were checked equal above, so each MoveNext on the
                                // entity enumerator finds a matching entity. Each entity is
                                // wrapped in a one-item list because the inherited update only
                                // reads entities[0].
                                enumerator.MoveNext();
                                entity = enumerator.Current;
                                list = new List<Entity>();
                                list.Add(entity);
                                base.UpdateEntity(transactionContext, list, feature, current);
                            }
                        }
                        finally
                        {
                            if (enumerator2 != null)
                            {
                                enumerator2.Dispose();
                            }
                        }
                    }
                }
                else
                {
                    // A geometry that is neither a LineString nor a non-empty MultiLineString
                    // removes all of the feature's entities.
                    modService.DeleteEntityInternal(transactionContext, entities, feature.FID);
                }
            }
        }

        /// <summary>
        /// Deletes the whole list, unlike the inherited version, which handles only a 2D first
        /// entity.
        /// </summary>
        public override void DeleteEntity(GwsTransactionContext transactionContext,
                                          IList<Entity> entities,
                                          FeatureClass featureClass,
                                          long fid)
        {
            base.modService.DeleteEntityInternal(transactionContext, entities, fid);
        }
    }
}
