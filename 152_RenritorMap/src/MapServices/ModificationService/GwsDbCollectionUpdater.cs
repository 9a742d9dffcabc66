/*
 * Sends updates and deletes for a feature's AutoCAD entities to a point, multi-line-string or
 * multi-polygon updater, chosen from the extended data on the first entity in the list. The
 * constructor builds one updater of each kind around the given modification service. It also
 * builds a private do-nothing updater, used when the list is empty or the first entity's data
 * handler reports it invalid. UpdateEntity and DeleteEntity each check one argument, call
 * GetUpdater and pass the call on unchanged, so all real work happens in the chosen updater.
 */
namespace Renritor.Map.MapServices.ModificationService
{
    using System.Collections.Generic;
    using Autodesk.AutoCAD.DatabaseServices;
    using Renritor.Data;
    using Renritor.Graphic;
    using Renritor.Map.Gws;

    using System;
    using System.Runtime.CompilerServices;

    public class GwsDbCollectionUpdater : GwsIDbEntityUpdater
    {
        private GwsIDbEntityUpdater mPointUpdater;
        private GwsIDbEntityUpdater mMultiLineStringUpdater;
        private GwsIDbEntityUpdater mMultiPolygonUpdater;
        private GwsIDbEntityUpdater mInvalidUpdater;
        protected GwsModificationService modService;

        /// <summary>
        /// Only entities[0] is inspected, so the list is expected to hold entities of one kind. The
        /// tests run in this order: an invalid handler selects the no-op updater; no extended data
        /// selects the point updater; a RingNumber of zero or more selects the polygon updater; a
        /// negative ring number selects the line-string updater. Example: a first entity with
        /// RingNumber 2 selects the multi-polygon updater.
        /// </summary>
        private GwsIDbEntityUpdater GetUpdater(IList<Entity> entities)
        {
            GwsIDbEntityUpdater updater;
            GwsXDataHandler handler = null;
            Entity entity = null;
            updater = null;
            if (null == entities)
            {
                // A null list throws here; only an empty list falls through to the no-op updater.
                throw new ArgumentNullException("entities");
            }

            if (entities.Count > 0)
            {
                entity = entities[0];
                handler = new GwsXDataHandler(entity);

                if (handler.IsValid)
                {
                    if (!handler.HasExtendedData)
                    {
                        updater = this.mPointUpdater;
                    }
                    else if (handler.RingNumber >= 0)
                    {
                        updater = this.mMultiPolygonUpdater;
                    }
                    else
                    {
                        updater = this.mMultiLineStringUpdater;
                    }
                }
                else
                {
                    updater = this.mInvalidUpdater;
                }
            }
            else
            {
                updater = this.mInvalidUpdater;
            }
            return updater;
        }

        public GwsDbCollectionUpdater(Renritor.Map.Gws.GwsModificationService modificationService)
        {
            this.mPointUpdater = new GwsDbPointUpdater(modificationService);
            this.mMultiLineStringUpdater = new GwsDbMultiLineStringUpdater(modificationService);
            this.mMultiPolygonUpdater = new GwsDbMultiPolygonUpdater(modificationService);
            this.mInvalidUpdater = new NullUpdater();
        }

        public virtual void UpdateEntity(GwsTransactionContext transactionContext,
                                         IList<Entity> entities,
                                         Feature feature,
                                         Geometry transformedGeometry)
        {
            if (null == transformedGeometry)
            {
                throw new ArgumentNullException("featureClass");
            }

            GetUpdater(entities).UpdateEntity(transactionContext, entities, feature, transformedGeometry);
        }

        public virtual void DeleteEntity(GwsTransactionContext transactionContext,
                                         IList<Entity> entities,
                                         FeatureClass featureClass,
                                         long fid)
        {
            if (null == featureClass)
            {
                throw new ArgumentNullException("featureClass");
            }

            GetUpdater(entities).DeleteEntity(transactionContext, entities, featureClass, fid);
        }

        /// <summary>
        /// Both calls do nothing, so unrecognised or empty entity lists are skipped instead of
        /// throwing.
        /// </summary>
        private class NullUpdater : GwsIDbEntityUpdater
        {
            public virtual void UpdateEntity(GwsTransactionContext transactionContext,
                                             IList<Entity> entities,
                                             Feature feature,
                                             Geometry transformedGeometry)
            {
                // noop
            }

            public virtual void DeleteEntity(GwsTransactionContext transactionContext,
                                             IList<Entity> entities,
                                             FeatureClass featureClass,
                                             long fid)
            {
                //noop
            }
        }
    }
}
