/*
 * Abstract base for line-shaped features that reshapes an existing AutoCAD polyline to a new
 * LineString geometry. The API_TO_AutoCAD converter turns the geometry into a temporary AutoCAD
 * entity, the modification service applies it to the drawing entity, and the temporary entity is
 * then disposed. RebuildEntities gives derived classes a fallback that deletes all of a feature's
 * entities and has the service recreate them from the feature class.
 */
namespace Renritor.Map.MapServices.ModificationService
{
    using Autodesk.AutoCAD.DatabaseServices;
    using Renritor.Data;
    using Renritor.GeometryConverter.API;
    using Renritor.GeometryConverter.Factory;
    using Renritor.Graphic;
    using Renritor.Map.Gws;

    using System;
    using System.Collections.Generic;
    using System.Runtime.CompilerServices;

    public abstract class GwsDbLineStringUpdater : GwsIDbEntityUpdater
    {
        protected GwsModificationService modService;

        protected GwsDbLineStringUpdater(GwsModificationService modificationService)
        {
            if (modificationService == null)
            {
                throw new ArgumentNullException("modService");
            }

            this.modService = modificationService;
        }

        /// <summary>
        /// Deletes first and then rebuilds, both in the same transaction context, for the feature
        /// with the given fid.
        /// </summary>
        protected void RebuildEntities(
            Renritor.Map.Gws.GwsModificationService modificationService,
            GwsTransactionContext transactionContext,
            System.Collections.Generic.IList<Autodesk.AutoCAD.DatabaseServices.Entity> entities,
            long fid,
            FeatureClass featureClass)
        {
            modificationService.DeleteEntityInternal(transactionContext, entities, fid);
            modificationService.ReBuildEntityInternal(transactionContext, fid, featureClass);
        }

        /// <summary>
        /// Only entities[0] is considered. A Polyline takes the 2D path; otherwise a Polyline3d
        /// takes the 3D path, which also passes the transaction context. Nothing happens if the
        /// geometry is not a LineString, if the entity is neither kind, or if the list is empty.
        /// </summary>
        public virtual void UpdateEntity(GwsTransactionContext transactionContext,
                                         IList<Entity> entities,
                                         Feature feature,
                                         Geometry transformedGeometry)
        {
            Polyline polyline = null;
            LineString lineString = null;
            IConverter converter = null;
            Polyline polyLine2d = null;
            Polyline3d polyLine3d = null;
            Polyline3d polyLine3d2 = null;
            if (entities.Count > 0)
            {
                polyline = entities[0] as Polyline;
                lineString = transformedGeometry as LineString;

                converter = GeometryConverterFactory.Instance.CreateConverter(GeometryConverterFactory.ConverterType.API_TO_AutoCAD);

                // 2D Polyline
                if (null != polyline && null != lineString)
                {
                    polyLine2d = (Polyline)converter.ConvertTo(lineString);
                    this.modService.UpdateLineStringEntity(polyline, polyLine2d);
                    // The converted polyline only serves as input to UpdateLineStringEntity and is
                    // disposed here once that call returns.
                    if (null != polyLine2d)
                    {
                        polyLine2d.Dispose();
                    }
                }
                else
                {
                    // 3D Polyline
                    polyLine3d = entities[0] as Polyline3d;
                    if (null != polyLine3d && null != lineString)
                    {
                        polyLine3d2 = (Polyline3d)converter.ConvertTo(lineString, typeof (Polyline3d));
                        this.modService.UpdateLineString3dEntity(transactionContext, polyLine3d, polyLine3d2);
                        if (null != polyLine3d2)
                        {
                            polyLine3d2.Dispose();
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Only a 2D Polyline first entity is deleted; a Polyline3d, any other entity type and an
        /// empty list are left alone.
        /// </summary>
        public virtual void DeleteEntity(GwsTransactionContext transactionContext,
                                         IList<Entity> entities,
                                         FeatureClass featureClass,
                                         long fid)
        {
            Polyline polyline = null;
            if (entities.Count > 0)
            {
                polyline = entities[0] as Polyline;
                if (null != polyline)
                {
                    this.modService.DeleteEntityInternal(transactionContext, polyline, fid);
                }
            }
        }
    }
}
