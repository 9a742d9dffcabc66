/*
 * Abstract base for polygon features that holds the modification service and shared helpers.
 * ValidatePolygon checks whether an entity group can take a polygon's rings in place,
 * RebuildEntities deletes and recreates all of a feature's entities, and DeleteEntity removes the
 * whole list.
 */
namespace Renritor.Map.MapServices.ModificationService
{
    using Autodesk.AutoCAD.DatabaseServices;
    using Renritor.Data;
    using Renritor.Graphic;
    using Renritor.Map.Gws;

    using System;
    using System.Collections.Generic;
    using System.Runtime.CompilerServices;

    public abstract partial class GwsDbPolygonUpdater : GwsIDbEntityUpdater
    {
        protected GwsModificationService modService;

        protected GwsDbPolygonUpdater(GwsModificationService modificationService)
        {
            if (modificationService == null)
            {
                throw new ArgumentNullException("modService");
            }

            this.modService = modificationService;
        }

        /// <summary>
        /// A group fits when it has one entity per ring (holes plus the outer ring) and each
        /// entity's type is exactly Polyline or Polyline3d, so subclasses fail. Example: a polygon
        /// with 2 holes needs 3 such entities, and a null list or a list of 2 entities returns
        /// false.
        /// </summary>
        protected bool ValidatePolygon(Polygon polygon, IList<Entity> entities)
        {
            IEnumerator<Entity> enumerator = null;
            bool isValid;
            Type type;
            Entity entity = null;
            type = null;
            if ((null != entities) && (entities.Count == (polygon.HolesCount + 1)))
            {
                enumerator = entities.GetEnumerator();
                try
                {
                    while (enumerator.MoveNext())
                    {
                        entity = enumerator.Current;
                        type = entity.GetType();
                        if ((type != typeof (Polyline)) && (type != typeof (Polyline3d)))
                        {
                            // Returning inside the try still runs the finally block, so the
                            // enumerator is disposed on this path too.
                            return false;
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
                isValid = true;
            }
            else
            {
                isValid = false;
            }
            return isValid;
        }

        protected void RebuildEntities(
            Renritor.Map.Gws.GwsModificationService modificationService,
            GwsTransactionContext transactionContext,
            System.Collections.Generic.IList<Autodesk.AutoCAD.DatabaseServices.Entity> entities,
            long fid,
            FeatureClass featureClass)
        {
            // Deletion comes first, then the service rebuilds the entities for fid from
            // featureClass, both in the same transaction context.
            modificationService.DeleteEntityInternal(transactionContext, entities, fid);
            modificationService.ReBuildEntityInternal(transactionContext, fid, featureClass);
        }

        public virtual void DeleteEntity(GwsTransactionContext transactionContext,
                                         IList<Entity> entities,
                                         FeatureClass featureClass,
                                         long fid)
        {
            this.modService.DeleteEntityInternal(transactionContext, entities, fid);
        }
    }
}
