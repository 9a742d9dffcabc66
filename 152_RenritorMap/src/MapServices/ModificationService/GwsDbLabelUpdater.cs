/*
 * Applies an edited label feature to its drawing. The first entity must be an MText, which takes
 * the Point geometry as its location, the LABEL_TEXT attribute as its contents and the ORIENTATION
 * attribute, converted between azimuth units, as its rotation. Deleting hands the single entity to
 * the modification service.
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

    /// <summary>
    /// Moves, rotates and re-texts the MText that draws a Renritor label feature.
    /// </summary>
    public class GwsDbLabelUpdater : GwsIDbEntityUpdater
    {
        protected GwsModificationService modService;

        public GwsDbLabelUpdater(GwsModificationService modService)
        {
            this.modService = modService;
        }

        /// <summary>
        /// Checks run in a fixed order: null list, empty list, first entity not MText, feature
        /// class not Label, geometry not a Point. Each one throws before anything is changed, so a
        /// failed call leaves the MText untouched. Only entities[0] is used; any further entities
        /// are ignored.
        /// </summary>
        public virtual void UpdateEntity(GwsTransactionContext transactionContext,
                                         IList<Entity> entities,
                                         Feature feature,
                                         Geometry transformedGeometry)
        {
            Point point3d;
            MText text = null;
            point3d = null;
            double rotation;
            Renritor.Data.Attribute attribute;
            Renritor.Data.Attribute attribute2 = null;
            attribute = null;

            if (entities == null)
            {
                throw new ArgumentNullException("ICollection<Entity^>^ must not be nullptr");
            }

            if (entities.Count < 1)
            {
                throw new ArgumentOutOfRangeException("Please provide at least one (1) entity in ICollection<Entity>");
            }

            text = entities[0] as MText;
            if (text == null)
            {
                throw new ArgumentException("GwsDbLabelUpdater can only handle MText type");
            }

            if (feature.FeatureClass.Type != FeatureClassType.Label)
            {
                throw new ArgumentException("GwsDbLabelUpdater can only handle Renritor Label features");
            }

            point3d = transformedGeometry as Point;

            if (null == point3d)
            {
                // The message names the actual geometry type, or the literal nullptr when no
                // geometry was passed, so the two failure cases can be told apart.
                var typeName = (transformedGeometry != null) ? transformedGeometry.GetType().Name : "nullptr";
                throw new ArgumentException(
                    string.Format("The geometry passed by transformedGeometry is not of type Point. Actual type: {0}",
                                  typeName));
            }

            var point3d2 = new Point3d(point3d.X, point3d.Y, point3d.Z);
            text.Location = point3d2;

            // A missing LABEL_TEXT attribute leaves the current contents as they are; a missing
            // ORIENTATION below likewise leaves the rotation unchanged.
            attribute2 = feature.Attributes["LABEL_TEXT"];
            if (attribute2 != null)
            {
                text.Contents = attribute2.ValueString;
            }

            attribute = feature.Attributes["ORIENTATION"];
            if (attribute != null)
            {
                rotation = attribute.ValueDouble;
                // The stored value is read in the connection's own azimuth unit. It is converted
                // with Conversion.BetweenAzimuths, using the π/2, grad and zero arguments passed
                // here, before it is written to the MText rotation.
                rotation = Conversion.BetweenAzimuths(rotation,
                                                 feature.FeatureClass.Connection.GetUnit(
                                                     MeasuringUnitType.Azimuth),
                                                 Math.PI / 2,
                                                 MeasuringUnit.Grad,
                                                 0);
                text.Rotation = rotation;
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

            // UpdateEntity accepts one or more entities, but deletion requires exactly one, so
            // zero or several entities throw.
            if (entities.Count != 1)
            {
                throw new ArgumentOutOfRangeException("Please provide exactly one(1) Entity in IList<Entity^>^");
            }

            this.modService.DeleteEntityInternal(transactionContext, entities[0], fid);
        }
    }
}
