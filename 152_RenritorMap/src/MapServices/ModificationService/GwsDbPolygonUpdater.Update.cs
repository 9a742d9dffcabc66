/*
 * Updates the polylines of one polygon feature from its edited geometry. The first entity pairs
 * with the outer ring and entity i with hole i - 1, so the list must be in ring order.
 * ValidatePolygon decides whether that pairing holds; when it does not, the entities are rebuilt
 * through RebuildEntities. Each ring is converted to the same polyline kind as its target, and the
 * converted data is copied into the existing entity.
 */
namespace Renritor.Map.MapServices.ModificationService
{
    using System.Collections.Generic;
    using Autodesk.AutoCAD.DatabaseServices;
    using Renritor.Data;
    using Renritor.GeometryConverter.API;
    using Renritor.GeometryConverter.Factory;
    using Renritor.Graphic;

    public abstract partial class GwsDbPolygonUpdater
    {
        /// <summary>
        /// Gives the outer ring polyline (the first entity) and each hole polyline the rings of the
        /// edited polygon; when the rings no longer match the entities, they are drawn anew.
        /// </summary>
        public virtual void UpdateEntity(GwsTransactionContext transactionContext,
                                         IList<Entity> entities,
                                         Feature feature,
                                         Geometry transformedGeometry)
        {
            Polygon polygon = transformedGeometry as Polygon;
            if (null == polygon)
            {
                // A geometry that is not a Polygon leaves the entities unchanged.
                return;
            }
            if (!ValidatePolygon(polygon, entities))
            {
                RebuildEntities(this.modService, transactionContext, entities, feature.FID, feature.FeatureClass);
                return;
            }
            IConverter converter = GeometryConverterFactory.Instance.CreateConverter(GeometryConverterFactory.ConverterType.API_TO_AutoCAD);
            for (int i = 0; i < entities.Count; i++)
            {
                // For example, with two holes, entities 0, 1 and 2 take the outer ring, Holes[0]
                // and Holes[1].
                Polygon ring = 0 == i ? polygon : polygon.Holes[i - 1];
                Polyline3d polyline3d = entities[i] as Polyline3d;
                if (null != polyline3d)
                {
                    // The converted polyline only supplies data and is disposed after copying; it
                    // is never added to the drawing.
                    using (Polyline3d converted = (Polyline3d)converter.ConvertTo(ring, typeof(Polyline3d)))
                    {
                        this.modService.UpdateLineString3dEntity(transactionContext, polyline3d, converted);
                    }
                }
                else
                {
                    using (Polyline converted = (Polyline)converter.ConvertTo(ring, typeof(Polyline)))
                    {
                        // Any entity that is not a 3D polyline is cast to a 2D Polyline, so the
                        // list may hold only these two kinds.
                        this.modService.UpdateLineStringEntity((Polyline)entities[i], converted);
                    }
                }
            }
        }
    }
}
