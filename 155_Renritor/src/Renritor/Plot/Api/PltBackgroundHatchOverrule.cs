using System;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.GraphicsInterface;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Colors;

namespace Renritor.Plot.Api
{
    using Exception = Autodesk.AutoCAD.Runtime.Exception;

    /// <summary>
    ///     Overlays the drawing behavior of an AcDbHatch object to provide for a plt-specific display behavior:
    ///     a hatch carrying plot xdata is only drawn in the viewport it is targeted at
    /// </summary>
    /// <remarks>
    ///     This class is implemented as a singleton. Setting IsOverruling registers the instance for the Hatch class
    ///     with the plot xdata filter and switches overruling on or off.
    /// </remarks>
    public class PltBackgroundHatchOverrule : DrawableOverrule
    {
        /// <summary>
        /// The hatch overrule instance that must be added to the hatch instance
        /// </summary>
        private static PltBackgroundHatchOverrule ms_instance;

        /// <summary>
        /// Indicates whether the overrule has already been registered with the given hatch instance, i.e. whether we don't have to bother about adding that manually
        /// </summary>
        private static Boolean ms_isAdded;
        /// <summary>
        /// Obtains the unique instance
        /// </summary>
        public static PltBackgroundHatchOverrule Instance
        {
            get
            {
                PltBackgroundHatchOverrule overrule = PltBackgroundHatchOverrule.ms_instance;
                return overrule;
            }
        }
        /// <summary>
        ///     Whether the overruling mechanism is engaged
        /// </summary>
        public static Boolean IsOverruling
        {
            get
            {
                // This is true only when this overrule has been registered and overruling is
                // switched on globally; Overrule.Overruling alone could be true because of other
                // overrules.
                Boolean isOverruling = ms_isAdded && Overrule.Overruling;
                return isOverruling;
            }
            set
            {
                PltBackgroundHatchOverrule overrule = null;
                // Registration happens only once, the first time the setter runs, even if that
                // first value is false; setting false later never removes the overrule.
                if (!ms_isAdded)
                {
                    overrule = PltBackgroundHatchOverrule.Instance;
                    // add our overrule
                    Overrule.AddOverrule(RXObject.GetClass(typeof(Hatch)), overrule, false);
                    // the filter name must match the Xdata under which our given data has been stored
                    overrule.SetXDataFilter("TbPlotXData");
                    ms_isAdded = true;
                }
                // Overrule.Overruling is a global switch, so changing it also switches every other
                // registered overrule on or off.
                if (value != Overrule.Overruling)
                {
                    Overrule.Overruling = value;
                }
            }
        }

        /// <see cref="Entity::ViewportDraw(ViewportDraw)"/>
        public override void ViewportDraw(Drawable drawable, ViewportDraw viewportDraw)
        {
            Hatch hatch = null;
            long viewportId = 0;
            Document doc = null;

            // The active document is used for locking and for the transaction, not necessarily the
            // hatch's own database.
            doc = Application.DocumentManager.MdiActiveDocument;
            hatch = drawable as Hatch;
            if (null == hatch)
            {
                // this shouldn't happen - but just to be sure the filename of this overrule really
                // only applies to hatches 
                base.ViewportDraw(drawable, viewportDraw);
                return;
            }
            // The lock is released by the using block on every return path, including the early
            // returns inside the transaction.
            using (PltDocumentLocker locker = new PltDocumentLocker(doc, false))
            {
                try
                {
                    Autodesk.AutoCAD.DatabaseServices.TransactionManager txMan = doc.TransactionManager;
                    using (Transaction transaction = txMan.StartTransaction())
                    {
                        ObjectId drawableId = drawable.ObjectId;
                        // The hatch is reopened from the transaction by its id, so its xdata is
                        // read through this transaction.
                        hatch = transaction.GetObject(drawableId, OpenMode.ForRead) as Hatch;
                        PltXDataReader reader = new PltXDataReader(hatch);
                        if (!reader.IsTbPlot)
                        {
                            transaction.Commit();
                            // A hatch without plot xdata is drawn normally in every viewport.
                            base.ViewportDraw(drawable, viewportDraw);
                            return;
                        }
                        if (!reader.TryGetLong("ADSK_RENRITOR_PLOT_ENTITY_TARGET_VIEWPORT_ID", ref viewportId))
                        {
                            transaction.Commit();
                            // A plot hatch that has no readable target viewport id is also drawn
                            // everywhere rather than being hidden.
                            base.ViewportDraw(drawable, viewportDraw);
                            return;
                        }

                        // We have found Xdata relevant for us and located the hatch - so now check whether
                        // the viewport currently being drawn is the one the hatch is targeted at
                        // - this code exclusively relies on Xdata associated with the hatch
                        transaction.Commit();
                        // The stored value is compared against the viewport's handle value, which
                        // is the form PltXDataWriter.AddValue(String, ObjectId) stores.
                        Handle curViewportHandle = viewportDraw.ViewportObjectId.Handle;
                        if (viewportId != curViewportHandle.Value)
                        {
                            // not us
                            return;
                        }
                        base.ViewportDraw(drawable, viewportDraw);
                        return;
                    }
                }
                catch (Exception rteEx)
                {
                    // After a runtime error the hatch is still drawn by the fallback below, so a
                    // failure shows the hatch instead of hiding it.
                    PltDebugHelper.AssertRuntimeException(rteEx);
                }
                base.ViewportDraw(drawable, viewportDraw);
            }
        }


        /// <see cref="Entity::WorldDraw(WorldDraw)"/>
        public override Boolean WorldDraw(Drawable drawable, WorldDraw worldDraw)
        {
            // Returning false makes AutoCAD call ViewportDraw, which is where the per-viewport
            // filtering is done.
            return false; // leave the drawing to ViewportDraw
        }

        /// <summary>
        /// Prevent external instantiating for being a singleton
        /// </summary>
        private PltBackgroundHatchOverrule()
        {
        }

        /// <summary>
        /// Static ctor doing the one-time initialization of the singleton instance
        /// </summary>
        static PltBackgroundHatchOverrule()
        {
            ms_isAdded = false;
            // The instance is created in the static constructor, so Instance is never null.
            ms_instance = new PltBackgroundHatchOverrule();
        }
    }
}
