/*
 * Moves and rotates the block reference that draws a point feature. The first entity must be a
 * BlockReference, which takes the Point geometry as its position and, when present, the
 * ORIENTATION attribute, converted between azimuth units, as its rotation. Deleting passes exactly
 * one entity to the modification service.
 */
namespace Renritor.Map.MapServices.ModificationService
{
    using System;
    using System.Collections.Generic;
    using System.Runtime.CompilerServices;
    using Autodesk.AutoCAD.DatabaseServices;
    using Autodesk.AutoCAD.Geometry;
    using Renritor.Data;
    using Renritor.Data.UnitSupport;
    using Renritor.Graphic;
    using Renritor.Map.Gws;

    public class GwsDbPointUpdater : GwsIDbEntityUpdater
    {
        protected GwsModificationService modService;

        public GwsDbPointUpdater(GwsModificationService modService)
        {
            if (modService == null)
            {
                throw new ArgumentNullException("modService");
            }

            this.modService = modService;
        }

        /// <summary>
        /// Validation runs before any change, in this order: null list, empty list, null feature,
        /// first entity not a BlockReference, geometry not a Point. A failed call therefore leaves
        /// the block as it was. Entities after the first are ignored.
        /// </summary>
        public virtual void UpdateEntity(GwsTransactionContext transactionContext,
                                         IList<Entity> entities,
                                         Feature feature,
                                         Geometry transformedGeometry)
        {
            Point point3d;
            BlockReference ref2 = null;
            point3d = null;
            double rotation;
            Renritor.Data.Attribute attribute = null;

            if (entities == null)
            {
                throw new ArgumentNullException("ICollection<Entity^>^ must not be nullptr");
            }

            if (entities.Count < 1)
            {
                throw new ArgumentOutOfRangeException("Please provide at least one (1) entity in ICollection<Entity>");
            }

            if (feature == null)
            {
                throw new ArgumentNullException("feature");
            }

            ref2 = entities[0] as BlockReference;
            if (ref2 == null)
            {
                throw new ArgumentException("GwsDbPointUpdater can only handle BlockReference type");
            }

            point3d = transformedGeometry as Point;

            if (null == point3d)
            {
                // The message reports the actual geometry type, or nullptr when none was given,
                // while both cases share one exception type.
                var typeName = (transformedGeometry != null) ? transformedGeometry.GetType().Name : "nullptr";
                throw new ArgumentException(
                    string.Format(
                        "The geometry passed by transformedGeometry is not of type Point. Actual type: {0}",
                        typeName));
            }

            Point3d point3d2 = new Point3d(point3d.X, point3d.Y, point3d.Z);
            ref2.Position = point3d2;

            // Without an ORIENTATION attribute the block keeps its current rotation, and only the
            // position changes.
            attribute = feature.Attributes["ORIENTATION"];
            if (attribute != null)
            {
                rotation = attribute.ValueDouble;
                // The value is read in the connection's azimuth unit and converted with
                // Conversion.BetweenAzimuths, using the same π/2, grad and zero arguments as the
                // label updater, so points and labels are rotated the same way.
                rotation = Conversion.BetweenAzimuths(rotation,
                                                 feature.FeatureClass.Connection.GetUnit(
                                                     MeasuringUnitType.Azimuth),
                                                 Math.PI / 2, MeasuringUnit.Grad,
                                                 0);
                ref2.Rotation = rotation;
            }
        }

        public virtual void DeleteEntity(GwsTransactionContext transactionContext,
                                         IList<Entity> entities,
                                         FeatureClass featureClass,
                                         long fid)
        {
            if (entities == null)
            {
                throw new ArgumentNullException("ICollection<Entity^>^ must not be nullptr");
            }

            // Exactly one entity is required; zero or several throw before anything is deleted.
            if (entities.Count != 1)
            {
                throw new ArgumentOutOfRangeException("Please provide exactly one(1) Entity in IList<Entity^>^");
            }

            this.modService.DeleteEntityInternal(transactionContext, entities[0], fid);
        }
    }
}
