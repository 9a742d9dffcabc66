using System;
using System.Collections.Generic;
using Autodesk.AutoCAD.ApplicationServices;
using Renritor.Plot.Data;

namespace Renritor.Plot.Api
{
    // The connector's other half: the plot drawings attached to it and the rendering events it raises.
    public partial class PltAutoCadConnector
    {
        private readonly List<PltPlotDwg> plotDwgs = new List<PltPlotDwg>();

        /// <summary>A plot is about to be rendered; a handler may cancel it.</summary>
        public event PlotRenderingEventHandler PlottingRendering;

        /// <summary>A rendering was cancelled by a PlottingRendering handler.</summary>
        public event PlotRenderingCanceledEventHandler PlottingRenderingCanceled;

        /// <summary>A plot was rendered into its drawing.</summary>
        public event PlotRenderedEventHandler PlottingRendered;

        /// <summary>Keeps the plot drawing; one already attached stays once.</summary>
        public void AttachPlotDwg(PltPlotDwg plotDwg)
        {
            if (null == plotDwg)
                throw new ArgumentNullException("plotDwg");
            lock (plotDwgs)
            {
                if (!plotDwgs.Contains(plotDwg))
                    plotDwgs.Add(plotDwg);
            }
        }

        /// <summary>Lets go of the plot drawing; false where it was not attached.</summary>
        public bool DetachPlotDwg(PltPlotDwg plotDwg)
        {
            if (null == plotDwg)
                throw new ArgumentNullException("plotDwg");
            lock (plotDwgs)
                return plotDwgs.Remove(plotDwg);
        }

        /// <summary>The attached drawing of the plot (by its feature id); null where there is none.</summary>
        public PltPlotDwg GetPlotDwg(IPlotBase plotBase)
        {
            if (null == plotBase)
                throw new ArgumentNullException("plotBase");
            lock (plotDwgs)
                return plotDwgs.Find(d => !d.IsDisposed && d.PlotBase.Feature.FID == plotBase.Feature.FID);
        }

        /// <summary>The attached plot drawing over the document; null where there is none.</summary>
        public PltPlotDwg GetPlotDwg(Document document)
        {
            if (null == document)
                throw new ArgumentNullException("document");
            lock (plotDwgs)
                return plotDwgs.Find(d => !d.IsDisposed && d.QuadatorDocument == document);
        }

        /// <summary>Opens a new drawing for the plot, attaches its plot drawing and makes it the active one.</summary>
        public PltPlotDwg OpenNewPlotDwg(IPlotBase plotBase)
        {
            if (null == plotBase)
                throw new ArgumentNullException("plotBase");
            Document document = Application.DocumentManager.Add(null);
            PltPlotDwg plotDwg = new PltPlotDwg(plotBase, document);
            AttachPlotDwg(plotDwg);
            ActiveDocument = document;
            return plotDwg;
        }

        internal void OnPlottingRendering(PltPlotRenderingEventArgs e)
        {
            PlotRenderingEventHandler handler = PlottingRendering;
            if (null != handler)
                handler(this, e);
        }

        internal void OnPlottingRenderingCanceled(PltPlotRenderingCanceledEventArgs e)
        {
            PlotRenderingCanceledEventHandler handler = PlottingRenderingCanceled;
            if (null != handler)
                handler(this, e);
        }

        internal void OnPlottingRendered(PltPlotRenderedEventArgs e)
        {
            PlotRenderedEventHandler handler = PlottingRendered;
            if (null != handler)
                handler(this, e);
        }
    }
}
