using System;
using System.Collections.Generic;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Renritor.Plot.Data;

namespace Renritor.Plot.Api
{
    // The renderer's half that was native code in the product.
    public partial class PltPlotRenderer
    {
        /// <summary>
        /// Draws the layout's viewports in the layout rendering order: the plot's main viewport and
        /// each map's viewport where it has one, first listed drawn first.
        /// </summary>
        private void ArrangeLayoutDrawOrder(PltPlotLayout plotLayout)
        {
            if (null == plotLayout)
                return;

            ObjectIdCollection drawOrderIds = new ObjectIdCollection();
            Document document = this.PlotDwg.QuadatorDocument;
            using (new PltDocumentLocker(document, false))
            using (Transaction transaction = document.TransactionManager.StartTransaction())
            {
                Layout layout = plotLayout.OpenLayoutChecked(OpenMode.ForRead, true);
                foreach (IPlotEntity entity in this.LayoutRenderingOrder)
                {
                    Viewport viewport = null;
                    if (entity is IPlotMap)
                        viewport = plotLayout.FindViewportForMap((IPlotMap)entity, layout);
                    else if (entity is IPlotBase)
                        viewport = plotLayout.FindMainViewport(layout);
                    if (null != viewport && !drawOrderIds.Contains(viewport.ObjectId))
                        drawOrderIds.Add(viewport.ObjectId);
                }
                transaction.Commit();
            }
            this.SetDrawOrder(plotLayout, drawOrderIds);
        }
    }
}
