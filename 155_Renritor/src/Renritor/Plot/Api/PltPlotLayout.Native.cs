using System;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.PlottingServices;
using Autodesk.Gis.Map.Platform;
using Renritor.Data.UnitSupport;
using Renritor.Graphic;
using Renritor.Plot.Data;
using TransactionManager = Autodesk.AutoCAD.DatabaseServices.TransactionManager;

namespace Renritor.Plot.Api
{
    // The layout's halves that were native code in the product: the plot
    // rotation, the switch that refreshes the layout, sending it to the plot engine, and the map
    // viewports with the world window each shows.
    public partial class PltPlotLayout
    {
        /// <summary>
        /// The rotation that lays the plot on the sheet: none where the sheet's long side already runs
        /// the way the plot wants it (landscape on a wide sheet, portrait on a tall one), else a quarter turn.
        /// </summary>
        private static PlotRotation _FindPlotRotation(bool isLandscape, bool isPaperWider)
        {
            return (isLandscape == isPaperWider) ? PlotRotation.Degrees000 : PlotRotation.Degrees090;
        }

        /// <summary>
        /// Switches to model space and back to the layout, so the layout is shown with the settings
        /// just written.
        /// </summary>
        private void _SwitchToModelDummy()
        {
            Database database = m_Document.Database;
            bool tileMode = database.TileMode;
            database.TileMode = true;
            database.TileMode = tileMode;
        }

        /// <summary>
        /// Sends the layout to its plotter through the plot engine. With throwOnBusyEngine a running
        /// plot is PlotEngineBussyException, else it gives false. A device that only plots to a file
        /// is MustPlotToFileException.
        /// </summary>
        public bool SendToPlotter(bool showProgressDialog, int nbrCopies, bool throwOnBusyEngine)
        {
            if (nbrCopies < 1)
            { throw new ArgumentOutOfRangeException("nbrCopies"); }

            if (!PlottingServiceAvailable)
            {
                if (throwOnBusyEngine)
                { throw new PlotEngineBussyException(); }
                return false;
            }

            using (new PltDocumentLocker(m_Document))
            {
                using (Transaction transaction = m_Document.TransactionManager.StartTransaction())
                {
                    Layout layout = OpenLayoutChecked(OpenMode.ForRead, true);

                    using (PlotConfig config = PlotConfigManager.SetCurrentConfig(layout.PlotConfigurationName))
                    {
                        if (PlotToFileCapability.MustPlotToFile == config.PlotToFileCapability)
                        { throw new MustPlotToFileException(); }
                    }

                    using (PlotEngine engine = PlotFactory.CreatePublishEngine())
                    {
                        engine.BeginPlot(null, null);
                        engine.PlotLayout(layout, m_Document.Name, nbrCopies);
                        engine.EndPlot(null);
                    }

                    transaction.Commit();
                }
            }
            return true;
        }

        /// <summary>The viewport of the plot's own map (the main viewport, FID -1) over the whole sheet.</summary>
        internal PltPlotViewport CreateMphViewport(AcMapMap plotMap, LayerTableRecord viewportLayer)
        {
            PltPlotViewport viewport = null;
            using (new PltDocumentLocker(m_Document, false))
            {
                TransactionManager transactionManager = m_Document.TransactionManager;
                using (Transaction transaction = transactionManager.StartTransaction())
                {
                    Layout layout = (Layout)transactionManager.GetObject(m_LayoutId, OpenMode.ForRead);
                    // The sheet as turned by the plot's rotation.
                    Point2d paper = layout.PlotPaperSize;
                    if (PlotRotation.Degrees090 == layout.PlotRotation || PlotRotation.Degrees270 == layout.PlotRotation)
                        paper = new Point2d(paper.Y, paper.X);
                    Viewport created = _ViewportCreate(layout, viewportLayer, -1, paper.X, paper.Y, new Point3d(paper.X / 2, paper.Y / 2, 0));
                    // The plot's world turns clockwise by its rotation (in the connection's azimuth unit).
                    IPlotMap mainMap = m_Plot.MainMap;
                    if (null != mainMap && null != mainMap.PlotCapture)
                        _ViewportSetView(created, mainMap.WorldCapture, mainMap.PlotCapture.Bounds,
                            -Conversion.FromUnitToUnit(m_Plot.Rotation, m_Plot.Connection.Connection.GetUnit(MeasuringUnitType.Azimuth), MeasuringUnit.Radian), m_Plot.PlotScale);
                    viewport = new PltPlotViewport(m_Plot, m_Document, layout, created.ObjectId);
                    transaction.Commit();
                }
            }
            viewport.DmMap = plotMap;
            return viewport;
        }

        /// <summary>
        /// The viewport of a map place holder over its rectangle on the sheet (the bounds of its plot
        /// capture, in millimetres), tagged with the map's FID.
        /// </summary>
        internal PltPlotViewport CreateMphViewport(IPlotMap plotMap, LayerTableRecord viewportLayer, AcMapMap map, bool hasBlockReference)
        {
            if (null == plotMap)
            { throw new ArgumentNullException("plotMap"); }

            PltPlotViewport viewport = null;
            BoundingCube bounds = plotMap.PlotCapture.Bounds;
            using (new PltDocumentLocker(m_Document, false))
            {
                TransactionManager transactionManager = m_Document.TransactionManager;
                using (Transaction transaction = transactionManager.StartTransaction())
                {
                    Layout layout = (Layout)transactionManager.GetObject(m_LayoutId, OpenMode.ForRead);
                    Viewport created = _ViewportCreate(layout, viewportLayer, plotMap.Feature.FID,
                        bounds.MaxX - bounds.MinX, bounds.MaxY - bounds.MinY,
                        new Point3d((bounds.MinX + bounds.MaxX) / 2, (bounds.MinY + bounds.MaxY) / 2, 0));
                    _ViewportSetView(created, plotMap.WorldCapture, bounds,
                        Conversion.FromUnitToUnit(plotMap.Orientation, m_Plot.Connection.Connection.GetUnit(MeasuringUnitType.Azimuth), MeasuringUnit.Radian), plotMap.PlotMapScale);
                    viewport = new PltPlotViewport(plotMap, m_Document, layout, created.ObjectId);
                    transaction.Commit();
                }
            }
            viewport.DmMap = map;
            return viewport;
        }

        /// <summary>
        /// Sets the world window the viewport shows (in the plot's length unit): the world point lies at the
        /// corner of the paper bounds, the world turned counter-clockwise by orientation (radians) and drawn at
        /// the scale, so the view is the bounds' world capture (a 277 mm high viewport at 1:500 shows 138.5 m).
        /// Left unset where the world point or the scale is not known.
        /// </summary>
        private void _ViewportSetView(Viewport viewport, Point world, BoundingCube bounds, double orientation, Scale scale)
        {
            if (null == world || !scale.IsDefined)
                return;
            if (double.IsNaN(orientation))
                orientation = 0.0;
            MeasuringUnit unit = MeasuringUnit.Meter;
            bool complying = false, isPhysical = false;
            m_Plot.Connection.GetDefaultLengthUnit(ref unit, ref complying, ref isPhysical);
            double factor = scale.NormalizedDenominator / 1000.0 / UnitDefinitions.UnitDef(unit).Factor;
            Vector2d toCenter = new Vector2d(viewport.CenterPoint.X - bounds.MinX, viewport.CenterPoint.Y - bounds.MinY) * factor;
            // The view's centre and twist are those of the display: the world turned by the twist.
            viewport.ViewCenter = (new Point2d(world.X, world.Y) + toCenter.RotateBy(orientation)).RotateBy(-orientation, Point2d.Origin);
            viewport.ViewHeight = viewport.Height * factor;
            viewport.TwistAngle = -orientation;
        }
    }
}
