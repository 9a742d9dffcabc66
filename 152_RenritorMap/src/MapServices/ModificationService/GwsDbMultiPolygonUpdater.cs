/*
 * Updates the entities of a multi-polygon feature, where each polygon is drawn as one outer-ring
 * polyline plus one polyline per hole. Entities are grouped by the ids in their extended data, and
 * the groups are checked against the polygons in order. Only if every group fits are the polygons
 * applied group by group through the inherited polygon update. Any mismatch falls back to deleting
 * and rebuilding all of the feature's entities; a plain Polygon skips grouping, and an empty or
 * non-multi geometry deletes everything.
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

    public class GwsDbMultiPolygonUpdater : GwsDbPolygonUpdater
    {
        public GwsDbMultiPolygonUpdater(GwsModificationService modificationService)
            : base(modificationService)
        {
        }

        public override void UpdateEntity(GwsTransactionContext transactionContext,
                                          IList<Entity> entities,
                                          Feature feature,
                                          Geometry transformedGeometry)
        {
            MultiPolygon multiPolygon;
            List<Entity> list;
            Dictionary<long, List<Entity>> dictionary;
            multiPolygon = null;
            list = null;
            dictionary = null;
            IEnumerator<Entity> enumerator = null;
            IEnumerator<long> enumerator2;
            List<long> outerRingKeys = null;

            if (null == entities)
            {
                throw new ArgumentNullException("entities");
            }

            if (null == feature)
            {
                throw new ArgumentNullException("feature");
            }

            // This is an exact type comparison, so only a Polygon itself takes the single-polygon
            // path; a null geometry throws at GetType.
            if (typeof (Polygon) == transformedGeometry.GetType())
            {
                base.UpdateEntity(transactionContext, entities, feature, transformedGeometry);
            }
            else
            {
                multiPolygon = transformedGeometry as MultiPolygon;

                if ((null != multiPolygon) && (multiPolygon.Count > 0))
                {
                    list = null;
                    dictionary = new Dictionary<long, List<Entity>>();
                    outerRingKeys = new List<long>();
                    enumerator = entities.GetEnumerator();
                    try
                    {
                        while (enumerator.MoveNext())
                        {
                            Entity entity = enumerator.Current;
                            GwsXDataHandler handler = new GwsXDataHandler(entity);
                            bool isOuterRing = 0 == handler.RingNumber;
                            // An outer ring (RingNumber 0) is keyed by its own ObjectId and a hole
                            // by its ParentObjectId, so a hole and its outer ring land in one
                            // group whichever comes first in the list.
                            long key = isOuterRing ? handler.ObjectId : handler.ParentObjectId;
                            if (dictionary.ContainsKey(key))
                            {
                                list = dictionary[key];
                            }
                            else
                            {
                                // Slot 0 is reserved for the outer ring and holes are appended
                                // after it, so each group reads outer ring first, then holes. A
                                // group that only ever receives holes keeps a null in slot 0.
                                list = new List<Entity>();
                                list.Add(null);
                                dictionary.Add(key, list);
                            }
                            if (isOuterRing)
                            {
                                list[0] = entity;
                                // Records groups in the order their outer rings appear in the
                                // entity list; this order is matched to the polygon order below.
                                outerRingKeys.Add(key);
                            }
                            else
                            {
                                list.Add(entity);
                            }
                        }
                    }
                    finally
                    {
                        if (enumerator != null)
                        {
                            enumerator.Dispose();
                        }
                    }

                    // Example: a two-polygon geometry whose entities form three groups cannot be
                    // matched one-to-one, so it is rebuilt.
                    if (dictionary.Count != multiPolygon.Count)
                    {
                        RebuildEntities(modService, transactionContext, entities, feature.FID, feature.FeatureClass);
                    }
                    else
                    {
                        // This first pass only validates. Each polygon takes the next outer-ring
                        // group, which must hold holes plus one entities, all of them Polyline or
                        // Polyline3d. If the group count matches but there are fewer outer rings
                        // than polygons, the keys run out and a rebuild is triggered.
                        enumerator2 = outerRingKeys.GetEnumerator();
                        bool hasRingGroup = true;
                        bool rebuilt = false;

                        foreach (Polygon polygon in multiPolygon)
                        {
                            if (enumerator2.MoveNext())
                            {
                                list = dictionary[enumerator2.Current];
                            }
                            else
                            {
                                list = new List<Entity>();
                                hasRingGroup = false;
                            }

                            if (!hasRingGroup || !ValidatePolygon(polygon, list))
                            {
                                RebuildEntities(modService, transactionContext, entities, feature.FID, feature.FeatureClass);
                                rebuilt = true;
                                break;
                            }
                        }

                        // The second pass runs only after every polygon has passed, and pairs
                        // polygons with the same groups in the same order.
                        if (!rebuilt)
                        {
                            bool ringGroupsUsedUp = false;
                            enumerator2 = outerRingKeys.GetEnumerator();
                            foreach (Polygon polygon2 in multiPolygon)
                            {
                                if (!ringGroupsUsedUp && enumerator2.MoveNext())
                                {
                                    list = dictionary[enumerator2.Current];
                                }
                                else
                                {
                                    list = new List<Entity>();
                                    ringGroupsUsedUp = true;
                                }

                                base.UpdateEntity(transactionContext, list, feature, polygon2);
                            }
                        }
                    }
                }
                else
                {
                    // An empty or non-multi geometry removes all of the feature's entities.
                    modService.DeleteEntityInternal(transactionContext, entities, feature.FID);
                }
            }
        }

        public override void DeleteEntity(GwsTransactionContext transactionContext,
                                          IList<Entity> entities,
                                          FeatureClass featureClass,
                                          long fid)
        {
            base.DeleteEntity(transactionContext, entities, featureClass, fid);
        }
    }
}
