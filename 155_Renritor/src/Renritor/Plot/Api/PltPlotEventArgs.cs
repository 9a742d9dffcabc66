/*
 * Event-argument types for the plot rendering flow and related notifications. Every constructor
 * rejects null arguments with ArgumentNullException and stores them in private fields exposed only
 * through read-only properties, so handlers receive a fixed set of objects. The two types deriving
 * from CancelEventArgs start with Cancel false and let a handler set it to true; the code that
 * raises the event decides what a true Cancel means. The rendered and rendering-canceled
 * notifications are plain EventArgs and offer no Cancel flag.
 */
using System;
using System.ComponentModel;
using Renritor.Plot.Data;
using System.Collections.Generic;
using Renritor.Display.DisplayModelManagement;

namespace Renritor.Plot.Api
{
    #region PltPlotRenderingEventArgs
    public class PltPlotRenderingEventArgs : CancelEventArgs
    {
        /// <summary>
        /// base(false) starts Cancel at false, so the event counts as canceled only if some handler
        /// sets it.
        /// </summary>
        public PltPlotRenderingEventArgs(PltPlotRenderer plotRenderer, IPlotBase plotBase)
            : base(false)
        {
            // Both checks run before any field is assigned, so no instance exists with a null
            // renderer or plot.
            if (null == plotRenderer)
            {
                throw new ArgumentNullException("plotRenderer");
            }
            if (null == plotBase)
            {
                throw new ArgumentNullException("plotBase");
            }

            _pRenderer = plotRenderer;
            _pPlotBase = plotBase;
        }

        #region Members
        public IPlotBase PlotBase
        {
            get
            {
                IPlotBase retPlotBase = _pPlotBase;
                return retPlotBase;
            }
        }
        public PltPlotRenderer Renderer
        {
            get
            {
                PltPlotRenderer ret = _pRenderer;
                return ret;
            }
        }
        #endregion Members

        #region Fields
        private PltPlotRenderer _pRenderer;
        private IPlotBase _pPlotBase;
        #endregion Fields
    }
    #endregion PltPlotRenderingEventArgs

    #region PltPlotRenderedEventArgs
    public class PltPlotRenderedEventArgs : EventArgs
    {
        #region PltPlotRenderedEventArgs
        public PltPlotRenderedEventArgs(PltPlotDwg plotDwg)
        {
            if (null == plotDwg)
            {
                throw new ArgumentNullException("plotDwg");
            }

            // Stored as given, so PlotDwg never returns null.
            _pPlotDwg = plotDwg;
        }
        #endregion PltPlotRenderedEventArgs

        #region Mermbers


        public PltPlotDwg PlotDwg
        {
            get
            {
                PltPlotDwg ret = _pPlotDwg;
                return ret;
            }
        } 
        #endregion Members

        #region Fields
        private PltPlotDwg _pPlotDwg;
        #endregion Fields
    }
    #endregion PltPlotRenderedEventArgs

    #region PltPlotRenderingCanceledEventArgs
    /// <summary>
    /// Carries the same renderer and plot pair as PltPlotRenderingEventArgs but derives from
    /// EventArgs, so handlers get no Cancel flag to change.
    /// </summary>
    public class PltPlotRenderingCanceledEventArgs : EventArgs
    {
        public PltPlotRenderingCanceledEventArgs(PltPlotRenderer plotRenderer, IPlotBase plotBase)
        {
            if (null == plotRenderer)
            {
                throw new ArgumentNullException("plotRenderer");
            }
            if (null == plotBase)
            {
                throw new ArgumentNullException("plotBase");
            }

            _pRenderer = plotRenderer;
            _pPlotBase = plotBase;
        }
        #region Members
        public IPlotBase PlotBase
        {
            get
            {
                IPlotBase retPlotBase = _pPlotBase;
                return retPlotBase;
            }
        }
        public PltPlotRenderer Renderer
        {
            get
            {
                PltPlotRenderer ret = _pRenderer;
                return ret;
            }
        }
        #endregion Members

        #region Fields
        private PltPlotRenderer _pRenderer;
        private IPlotBase _pPlotBase;
        #endregion Fields
    }
    #endregion PltPlotRenderingCanceledEventArgs
    #region TbVariablePlotEventArgs

    /// <summary>
    /// Provides arg for event TbVariablePlot
    /// </summary>
    public class TbVariablePlotEventArgs : CancelEventArgs
    {
        #region TbVariablePlotEventArgs

        /// <summary>
        /// Ctor of TbVariablePlotEventArgs
        /// </summary>
        /// <param name="variablesArg">IDictionary of variables</param>
        internal TbVariablePlotEventArgs(IDictionary<string, string> variablesArg)
            : base(false)
        {
            // The constructor is internal, so only this assembly can create these arguments; a
            // null dictionary is refused, but an empty one is accepted.
            if (null == variablesArg)
            {
                throw new ArgumentNullException("variablesArg");
            }

            // Keeps the caller's dictionary reference, not a copy, so entries a handler adds or
            // changes through Variables are visible to the code that raised the event.
            _pVariables = variablesArg;
        }

        #endregion TbVariablePlotEventArgs

        #region PropertyGridControl	

        /// <summary>
        /// Returns IDictionary of variables.
        /// </summary>
        public IDictionary<string, string> Variables
        {
            get
            {
                IDictionary<string, string> retValue = _pVariables;
                return retValue;
            }
        }

        #endregion PropertyGridControl

        private IDictionary<string, string> _pVariables;
    }
    #endregion TbVariablePlotEventArgs

    /// <summary>
    /// Its constructor is internal as well, so only this assembly can create it; both the plot
    /// entity and the loaded display model map must be non-null.
    /// </summary>
    public class DisplayModelMapLoadedEventArgs : EventArgs
    {
        #region DisplayModelMapLoadedEventArgs

        /// <summary>
        /// Ctor of DisplayModelMapLoadedEventArgs
        /// </summary>
        /// <param name="plotEntityArg">IPlotEntity</param>
        /// <param name="displayModelMapArg">IDisplayModelMap</param>
        internal DisplayModelMapLoadedEventArgs(IPlotEntity plotEntityArg,  IDisplayModelMap displayModelMapArg)
        {
            if (null == plotEntityArg)
            {
                throw new ArgumentNullException("plotEntityArg");
            }
            if (null == displayModelMapArg)
            {
                throw new ArgumentNullException("displayModelMapArg");
            }
            _pPlotEntity = plotEntityArg;
            _pDisplayModelMap = displayModelMapArg;
        }

        #endregion DisplayModelMapLoadedEventArgs

        #region PropertyGridControl	

        /// <summary>
        /// Returns the plot entity.
        /// </summary>
        public IPlotEntity PlotEntity
        {
            get
            {
                IPlotEntity retValue = _pPlotEntity;
                return retValue;
            }
        }


        public IDisplayModelMap DisplayModelMap
        {
            get
            {
                IDisplayModelMap retValue = _pDisplayModelMap;
                return retValue;
            }
        }

        #endregion PropertyGridControl

        private IPlotEntity _pPlotEntity;
        private IDisplayModelMap _pDisplayModelMap;
    }


}
