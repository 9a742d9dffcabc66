/*
 * Renders a plot and its map placeholders into a drawing. Render checks the application state,
 * fires the rendering event, and validates the plot. It then gets or opens the plot drawing and
 * writes variables. Next it loads and draws display models into maps, inserts external drawings as
 * blocks, builds the optional paperspace layout with one viewport per map, and finally picks the
 * current map and regenerates. The map dictionary keyed by feature id and the per-draw-index load
 * settings are shared by these steps. The progress counters are shared by the progress callbacks,
 * which run only while a progress bar exists.
 */
using System;
using System.Collections.Generic;
using System.Text;

using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.PlottingServices;

using OSGeo.MapGuide;
using Autodesk.Gis.Map.Platform;

using Renritor.Collections.Generic;
using Renritor.Plot.Data;
using Renritor.Plot.Data.Model;
using Renritor.Data;
using Renritor.Data.UnitSupport;
using Renritor.CoordinateSystem.Factory;
using Renritor.Display.DisplayModelManagement;
using Renritor.Display.DisplayModelManagement.Schema;
using Renritor.Display.GraphicsGeneration;

namespace Renritor.Plot.Api
{
    /// <summary>
    /// Base class to render a <see cref="Renritor.Plot.Data.IPlotBase"/> and its
    /// <see cref="Renritor.Plot.Data.IPlotMap"/>s to an Autodesk AutoCad .dwg
    /// </summary>
    public partial class PltPlotRenderer : IDisposable
    {
        #region fields

        /// <summary>
        /// Drawing that receives the output; set by two of the constructors or opened during
        /// rendering, and replaced by a new drawing unless ReuseDrawing is set.
        /// </summary>
        private PltPlotDwg mPlotDwg;

        private IPlotBase mpPlotBase;

        private AcMapMap mCurrentMap;

        private string mCoordinateSystemWKT;

        /// <summary>
        /// Cached length unit of the connection; the default enum value means not yet read, which
        /// is why ClearInternalFields resets it to 0.
        /// </summary>
        private MeasuringUnit mPlotUnit;

        private bool mRenderingStarted;
        private bool mCanceled;
        /// <summary>
        /// Backing field of MarkPlotRendered; when true, a finished rendering sets the plot's InUse
        /// flag to false.
        /// </summary>
        private bool mUnloadReloadPlotDisplayModelWorkAround;

        private RenderingModeOptions mGlobalRenderingSettings;

        private bool mCreatePaperspaceLayout;
        private bool mSwitchToLayout;
        private bool mShowProgressBar;
        private bool mLoadPlotDisplayModel;

        private PltProgressBar mPltProgressBar;
        private PltPaper mpPaper;

        private double? mPlotMarginOffsetX;
        private double? mPlotMarginOffsetY;

        /// <summary>
        /// Draw indices of maps whose display model must not be loaded; a map is loaded unless its
        /// draw index is listed here.
        /// </summary>
        private Renritor.Collections.Generic.HashSet<long> mMapsNotToLoadDmMap;
        /// <summary>
        /// Maps explicitly assigned per draw index through SetAssociatedDmMap; an entry here takes
        /// precedence over every other case in PreparePlotMapList.
        /// </summary>
        private HashMap<long, AcMapMap> mMapsToLoadDmWith;

        private IList<IPlotEntity> mpLayoutRenderingOrder;

        /// <summary>
        /// Collections registered through NotifyListener(ICollection); each map added to the
        /// drawing while drawing display models is appended to every one of them.
        /// </summary>
        private ICollection<ICollection<AcMapMap>> mNotifyListeners;

        private bool mUndoRecordingEnabled;
        private Database mpDbForUndoRecordingStatus;

        private ICollection<IDisplayModelRepository> mLookupRepositories;

        /// <summary>
        /// Progress counters for per-layer messages during display model drawing; -1 marks them
        /// inactive outside DrawDisplayModelMaps, and the layer handler does nothing while any of
        /// them is zero or below.
        /// </summary>
        private int mMphAutoHandlingCurrentMphCount;
        private int mMphAutoHandlingTotalMphCount;
        private int mMphAutoHandlingLastMphCount;
        private int mMphAutoHandlingLastProgressValue;

        #endregion fields

        #region events


        /// <summary>
        /// Event indicating that the TB's variables are beeing initialized
        /// </summary>
        public event TbVariablePlotEventHandler TbVariableInitializing;


        /// <summary>
        /// Event indicating that a display model map has been loaded
        /// </summary>
        public event DisplayModelMapLoadedEventHandler DisplayModelMapLoaded;


        #endregion events

        #region public properties

        /// <summary>
        /// True if the last rendering has been canceled
        /// </summary>
        public
        bool Canceled
        {
            get
            {
                return mCanceled;
            }
        }


        /// <summary>
        /// Paperspace layout should be created during rendering. Default: true.
        /// </summary>
        public
        bool CreatePaperspaceLayout
        {
            get
            {
                return mCreatePaperspaceLayout;
            }
            set
            {
                mCreatePaperspaceLayout = value;
                // Turning the layout off also turns SwitchToLayout off, because there would be no
                // layout to switch to; turning it back on does not restore SwitchToLayout.
                if (!mCreatePaperspaceLayout)
                {
                    this.SwitchToLayout = false;
                }
            }
        }


        /// <summary>
        /// After rendering is done, switch to the plot layout. Default: true
        /// </summary>
        public
        bool SwitchToLayout
        {
            get
            {
                return mSwitchToLayout;
            }
            set
            {
                mSwitchToLayout = value;
            }
        }


        /// <summary>
        /// Show a progress bar during rendering. Default: true.
        /// </summary>
        public
        bool ShowProgressBar
        {
            get
            {
                return mShowProgressBar;
            }
            set
            {
                mShowProgressBar = value;
            }
        }


        /// <summary>
        /// Set this to true if you want the <see cref="Renritor.Data.TBConnection"/>'s 
        /// ability to check out/in plots to work. Default: false.
        /// </summary>
        public
        bool MarkPlotRendered
        {
            get
            {
                return mUnloadReloadPlotDisplayModelWorkAround;
            }
            set
            {
                mUnloadReloadPlotDisplayModelWorkAround = value;
            }
        }


        public
        PltPaper PlotPaper
        {
            get
            {
                return mpPaper;
            }
            set
            {
                mpPaper = value;
            }
        }


        public
        double? PlotMarginOffsetX
        {
            get
            {
                return mPlotMarginOffsetX;
            }
            set
            {
                mPlotMarginOffsetX = value;
            }
        }


        public
        double? PlotMarginOffsetY
        {
            get
            {
                return mPlotMarginOffsetY;
            }
            set
            {
                mPlotMarginOffsetY = value;
            }
        }


        /// <summary>
        /// Specify the order in which objects are rendered into the paperspace layout
        /// </summary>
        public
        IList<IPlotEntity> LayoutRenderingOrder
        {
            get
            {
                // With no explicit order set, the default order (all maps, then the plot) is
                // computed once and cached.
                if (null == mpLayoutRenderingOrder)
                {
                    mpLayoutRenderingOrder = this.GetPlotsInVisualLayerOrderList();
                }

                // A copy is returned, so callers, including CreatePaperspaceLayout2 which appends
                // to it, cannot change the stored order.
                return new List<IPlotEntity>(mpLayoutRenderingOrder);
            }
            set
            {
                IList<IPlotEntity> lvpRenderingOrder = null;
                IPlotMap lvpIPlotMap = null;
                IPlotBase lvpIPlotBase = null;
                IPlotEntity lvpEntity = null;
                bool lvBaseAdded = false;

                // A null or empty list resets to the default order on the next read.
                if (null == value || 0 == value.Count)
                {
                    mpLayoutRenderingOrder = null;
                }
                else
                {
                    lvpRenderingOrder = new List<IPlotEntity>();

                    using (IEnumerator<IPlotEntity> lvEnum = value.GetEnumerator())
                    {
                        while (lvEnum.MoveNext())
                        {
                            lvpEntity = lvEnum.Current;
                            // A null element aborts the whole assignment and leaves the previous
                            // order unchanged, because the field is only written after the loop.
                            if (null == lvpEntity)
                            {
                                throw new ArgumentNullException("Didn't expect getting a NULL reference in the draw order list", "renderingOrder");
                            }

                            lvpIPlotBase = lvpEntity as IPlotBase;

                            // Only the first plot base entry is taken; once lvBaseAdded is set
                            // every later entry is checked as a map, so a repeated plot base is
                            // skipped by the continue below.
                            if (lvBaseAdded || null == lvpIPlotBase)
                            {
                                if (null == (lvpIPlotMap = lvpEntity as IPlotMap))
                                {
                                    // Entities that are neither a plot base nor a map are silently
                                    // dropped.
                                    continue;
                                }

                                // Maps must belong to this renderer's plot; a foreign map rejects
                                // the whole list.
                                if (false == lvpIPlotMap.Parent.Equals(this.PlotBase))
                                    throw new ArgumentException("The parent IPlotBase of one IPlotMap passed in [renderingOrder] does not match that of this renderer", "renderingOrder");

                                lvpRenderingOrder.Add(lvpIPlotMap);
                            }
                            else
                            {
                                if (!lvpIPlotBase.Equals(this.PlotBase))
                                    throw new ArgumentException("The IPlotBase entity contained in [renderingOrder] does not match that of this renderer", "renderingOrder");

                                lvBaseAdded = true;
                                lvpRenderingOrder.Add(lvpIPlotBase);
                            }
                        }
                    }

                    // If every entry was dropped, the stored order falls back to the default
                    // rather than becoming an empty list.
                    if (0 == lvpRenderingOrder.Count)
                    {
                        mpLayoutRenderingOrder = null;
                    }
                    else
                    {
                        mpLayoutRenderingOrder = lvpRenderingOrder;
                    }
                }
            }
        }


        public
        RenderingModeOptions GlobalRenderingSettings
        {
            get
            {
                return mGlobalRenderingSettings;
            }
            set
            {
                // Exactly one of the two auto-handling flags is kept after every assignment: none
                // set adds MultiDmMapAutoHandling, both set clears MultiDmMapAutoHandlingAll.
                const RenderingModeOptions lvcMask = RenderingModeOptions.MultiDmMapAutoHandlingAll | RenderingModeOptions.MultiDmMapAutoHandling;

                if (0 == (value & lvcMask))
                {
                    // Example: assigning a value with neither flag yields value plus
                    // MultiDmMapAutoHandling.
                    value |= RenderingModeOptions.MultiDmMapAutoHandling;
                }
                else if ((int) lvcMask == ((int) value & (int) lvcMask))
                {
                    // Example: assigning a value with both flags keeps MultiDmMapAutoHandling and
                    // drops MultiDmMapAutoHandlingAll.
                    value &= ~RenderingModeOptions.MultiDmMapAutoHandlingAll;
                }

                mGlobalRenderingSettings = value;
            }
        }


        public
        RenderingModeOptions ToggleGlobalRenderingFlag(RenderingModeOptions singleFlag, bool setOn)
        {
            // Reads and writes through the property so the normalizing setter applies; clearing
            // MultiDmMapAutoHandling while MultiDmMapAutoHandlingAll is off therefore sets it
            // again, and the returned value shows the result.
            RenderingModeOptions lvCurr = this.GlobalRenderingSettings;

            if (setOn)
            {
                lvCurr |= singleFlag;
            }
            else
            {
                lvCurr &= ~singleFlag;
            }

            this.GlobalRenderingSettings = lvCurr;

            return this.GlobalRenderingSettings;
        }


        public
        bool LoadPlotDisplayModel
        {
            get
            {
                return mLoadPlotDisplayModel;
            }
            set
            {
                mLoadPlotDisplayModel = value;
            }
        }


        public
        PltPlotDwg PlotDwg
        {
            get
            {
                return mPlotDwg;
            }
        }


        public
        IPlotBase PlotBase
        {
            get
            {
                return mpPlotBase;
            }
        }


        public
        AcMapMap CurrentMap
        {
            get
            {
                return mCurrentMap;
            }
            set
            {
                mCurrentMap = value;
            }
        }


        public
        ICollection<IDisplayModelRepository> DisplayModelLookupRepositories
        {
            get
            {
                // Created lazily with the graphics generator's repository as the first entry; the
                // live collection is returned, so callers can add further repositories before
                // Render.
                if (null == mLookupRepositories)
                {
                    mLookupRepositories = new List<IDisplayModelRepository>();

                    mLookupRepositories.Add(GraphicsGeneratorFactory.Instance.DisplayModelRepository);
                }

                return mLookupRepositories;
            }
        }


        #endregion public properties

        #region public methods

        /// <summary>
        /// Determines if the <see cref="Renritor.Display.DisplayModelManagement.IDisplayModel"/> 
        /// (or "display model") of the given <see cref="Renritor.Plot.Data.IPlotMap"/> should be loaded
        /// during rendering. The default is <i>true</i> for all maps until being directly set to false by 
        /// calling <see cref="SetLoadMapDisplayModel"/> or <see cref="SetLoadAllMapDisplayModels"/>
        /// </summary>
        /// <param name="plotMap"></param>
        /// <param name="loadDisplayModel"></param>
        public
        void SetLoadMapDisplayModel(IPlotMap plotMap, bool loadDisplayModel)
        {
            if (null == plotMap)
                throw new ArgumentNullException("plotMap");

            // Settings are keyed by draw index, so a map from another plot would collide with this
            // plot's entries and is rejected.
            if (false == plotMap.Parent.Equals(mpPlotBase))
                throw new ArgumentException("The IPlotMap's parent plot(-template) doesn't refer to the same instance this renderer works on", "plotMap");

            long lvNdx = plotMap.DrawIndex;

            if (loadDisplayModel)
            {
                // Re-enabling loading also drops any explicitly associated map through
                // SetAssociatedDmMap(plotMap, null); that call does not come back here because it
                // only calls this method for a non-null map.
                mMapsNotToLoadDmMap.Remove(lvNdx);

                this.SetAssociatedDmMap(plotMap, null);
            }
            else
            {
                // Disabling loading leaves an associated map, if any, in place; PreparePlotMapList
                // checks associations before this set.
                mMapsNotToLoadDmMap.Put(lvNdx);
            }
        }


        /// <summary>
        /// Sets the <see cref="SetLoadMapDisplayModel"/> flag on all yet known <see cref="IPlotMap"/>s
        /// of the <see cref="PlotBase"/>. 
        /// </summary>
        /// <param name="loadDisplayModels">True to load the <see cref="Renritor.Display.DisplayModelManagement.IDisplayModel"/>
        /// or (or "display model") of all <see cref="Renritor.Plot.Data.IPlotMap"/>s; or False to not load any.</param>
        public
        void SetLoadAllMapDisplayModels(bool loadDisplayModels)
        {
            IEnumerator<IPlotMap> lvEnum = null;
            IPlotMap lvMap = null;

            // Both branches start from an empty set, so false lists every current map exactly once
            // and true lists none.
            mMapsNotToLoadDmMap.Clear();

            if (loadDisplayModels)
            {
                // Loading all display models also removes every explicit map association.
                mMapsToLoadDmWith.Clear();
            }
            else
            {
                // Only maps present in the plot now are listed; maps added later still default to
                // loading.
                using (lvEnum = mpPlotBase.Maps.GetEnumerator())
                {
                    while (lvEnum.MoveNext())
                    {
                        lvMap = lvEnum.Current;

                        mMapsNotToLoadDmMap.Add(lvMap.DrawIndex);
                    }
                }
            }
        }


        /// <summary>
        /// Tests if the <see cref="SetLoadMapDisplayModel"/> flag is set for the given <see cref="IPlotMap"/>
        /// </summary>
        /// <param name="plotMap"></param>
        /// <returns></returns>
        public
        bool GetLoadMapDisplayModel(IPlotMap plotMap)
        {
            if (null == plotMap)
                throw new ArgumentNullException("plotMap");

            if (false == plotMap.Parent.Equals(mpPlotBase))
                throw new ArgumentException("The IPlotMap's parent plot(-template) doesn't refer to the same instance this renderer works on", "plotMap");

            bool lvToDo;
            long lvNdx;

            lvNdx = plotMap.DrawIndex;

            // A map not listed in the not-to-load set is loaded, which makes true the default for
            // any map never configured.
            lvToDo = !mMapsNotToLoadDmMap.Contains(lvNdx);

            return lvToDo;
        }


        /// <summary>
        /// Allows you to specify the <see cref="Autodesk.Gis.Map.Platform.AcMapMap"/>
        /// to use for rendering of a certain <see cref="Renritor.Plot.Data.IPlotMap"/>. This
        /// usually only needs to be done if <see cref="LoadPlotDisplayModel"/> is set to 
        /// <i>true</i> and <see cref="SetLoadMapDisplayModel"/> for the same <see cref="IPlotMap"/>.
        /// <br/>
        /// If this method is called, then <see cref="SetLoadMapDisplayModel"/> (for the same <see cref="IPlotMap"/>)
        /// will automatically be set to <i>false</i> as well. 
        /// <br/>
        /// Use this method if you need to render multiple plots into the same .dwg (see <see cref="MarkPlotRendered"/>).
        /// </summary>
        /// <param name="plotMap"></param>
        /// <param name="dmMap"></param>
        public
        void SetAssociatedDmMap(IPlotMap plotMap, AcMapMap dmMap)
        {
            if (null == plotMap)
                throw new ArgumentNullException("plotMap");

            if (false == plotMap.Parent.Equals(mpPlotBase))
                throw new ArgumentException("The IPlotMap's parent plot(-template) doesn't refer to the same instance this renderer works on", "plotMap");

            long lvNdx = plotMap.DrawIndex;

            if (null == dmMap)
            {
                mMapsToLoadDmWith.Remove(lvNdx);
            }
            else
            {
                // When Put reports false, the indexer assigns the value instead, so an existing
                // association for this draw index is replaced.
                if (!mMapsToLoadDmWith.Put(lvNdx, dmMap))
                {
                    mMapsToLoadDmWith[lvNdx] = dmMap;
                }

                // An associated map replaces the display model, so loading is switched off for the
                // same draw index.
                this.SetLoadMapDisplayModel(plotMap, false);
            }
        }


        /// <summary>
        /// Tests wether a <see cref="Autodesk.Gis.Map.Platform.AcMapMap"/> is associated to a given
        /// <see cref="Renritor.Plot.Data.IPlotMap"/>, explicitely, via <see cref="SetAssociatedDmMap"/>
        /// </summary>
        /// <param name="plotMap"></param>
        /// <returns></returns>
        public
        AcMapMap GetAssociatedDmMap(IPlotMap plotMap)
        {
            AcMapMap lvMap = null;

            if (null == plotMap)
                throw new ArgumentNullException("plotMap");

            if (false == plotMap.Parent.Equals(mpPlotBase))
                throw new ArgumentException("The IPlotMap's parent plot(-template) doesn't refer to the same instance this renderer works on", "plotMap");

            long lvNdx = plotMap.DrawIndex;

            lvMap = null;

            // lvMap stays null when no association exists for the draw index.
            mMapsToLoadDmWith.TryGetValue(lvNdx, ref lvMap);

            return lvMap;
        }


        /// <summary>
        /// This is the core method. Renders the <see cref="PlotBase"/> to the assigned AutoCAD drawing.
        /// </summary>
        public
        void Render()
        {
            try
            {
                // InternalRender does the work; the cleanup below runs whether it finishes,
                // returns after a cancel, or throws.
                this.InternalRender();
            }
            finally
            {
                // All event subscriptions are dropped after each render, so handlers must be
                // attached again before the next call to Render.
                this.ClearEvents();

                // Restores undo recording on the drawing's database only if InternalRender found
                // it on and turned it off.
                if (mUndoRecordingEnabled && null != mpDbForUndoRecordingStatus)
                    mpDbForUndoRecordingStatus.DisableUndoRecording(false);

                mUndoRecordingEnabled = false;
                mpDbForUndoRecordingStatus = null;
            }
        }


        #endregion public methods

        #region private methods

        private
        void ClearInternalFields()
        {
            // Resets every field to its default; called first by each constructor.
            mRenderingStarted = false;
            mCanceled = false;
            mUnloadReloadPlotDisplayModelWorkAround = false;

            mPlotDwg = null;
            mpPlotBase = null;
            mCurrentMap = null;

            mCreatePaperspaceLayout = true;
            // Assigned directly, so the setter's normalization of the auto-handling flags does not
            // apply to this default.
            mGlobalRenderingSettings = RenderingModeOptions.Default;
            mShowProgressBar = true;
            mSwitchToLayout = true;
            mpPaper = null;
            mLoadPlotDisplayModel = true;

            mPlotMarginOffsetX = null;
            mPlotMarginOffsetY = null;

            mMapsNotToLoadDmMap = new Renritor.Collections.Generic.HashSet<long>();
            mMapsToLoadDmWith = new HashMap<long, AcMapMap>();
            mNotifyListeners = new Renritor.Collections.Generic.HashSet<ICollection<AcMapMap>>();
            mpLayoutRenderingOrder = null;

            mUndoRecordingEnabled = false;
            mCoordinateSystemWKT = null;
            mPlotUnit = 0;
            mpDbForUndoRecordingStatus = null;

            // -1 marks the per-layer progress counters as inactive.
            mMphAutoHandlingCurrentMphCount = -1;
            mMphAutoHandlingTotalMphCount = -1;
            mMphAutoHandlingLastMphCount = -1;
            mMphAutoHandlingLastProgressValue = -1;
        }


        private
        void InternalRender()
        {
            Autodesk.AutoCAD.ApplicationServices.Document lvpDoc = null;
            Database lvpDb = null;

            AcMapMapManagementService lvpMdSvc = null;
            AcMapMap lvpLastMphEditedMap = null;
            TbVariablePlotEventArgs lvpVarEventArgs = null;
            PltPlotRenderingEventArgs lvpRenderingEventArgs = null;

            PltAutoCadConnector lvpConnector = null;
            IPlotConnection lvpIPlotConnection = null;
            IDictionary<string, string> lvNewVariables = null;
            PlotTBVariableHelper lvpVariableHelper = null;

            IList<KeyValuePair<IPlotMap, IDisplayModelMap>> lvpGeneratedMaps = null;

            IDictionary<long, AcMapMap> lvpAttachedMphMapsMap = null;
            HashMap<IPlotMap, PltDisplayModelMapBlockRefDescriptor> lvpBlockRefsMphMapMap = null;
            HashMap<IPlotMap, PltDisplayModelMapBlockRefDescriptor> lvpPreviewBlockRefsMap = null;

            string lvCurrentPlotName = null;
            PltExternalDrawingRepository lvpExternalDrawingRepository = null;
            PltPlotLayout lvpPlotLayout = null;
            PltPlotRenderedEventArgs lvpRenderedEventArgs = null;
            PltPlotRenderingCanceledEventArgs lvpRenderingCanceledEventArgs = null;
            PltProgressBar lvpOwnedProgressBar = null;

            // Set before the checks below, so it is true even when rendering fails at once.
            this.mRenderingStarted = true;

            // Rendering needs the application context and an idle application, since it opens,
            // activates and locks documents.
            if (!Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.IsApplicationContext)
                throw new NotInApplicationContextException();

            if (!Autodesk.AutoCAD.ApplicationServices.Application.IsQuiescent)
                throw new ApplicationNotQuiescentException();

            try
            {
                if (this.mShowProgressBar)
                {
                    mPltProgressBar = new PltProgressBar();
                    // Only a progress bar created here is disposed in the finally block;
                    // mPltProgressBar is what the notification methods read.
                    lvpOwnedProgressBar = mPltProgressBar;
                }

                lvCurrentPlotName = mpPlotBase.Name;

                this.NotifyListener(string.Format(PltResources.Instance.GetString("msg_InitPlotRendering"), lvCurrentPlotName), 0);

                lvpIPlotConnection = mpPlotBase.Connection;
                lvpConnector = PltAutoCadConnector.GetCurrent(lvpIPlotConnection);

                // Call plotting rendering event:
                // this is the last chance to paint something into the QUADATOR drawing before
                // AutoCAD locks it for plotting (TB is unable to recognize a re-generation in this context)
                lvpRenderingEventArgs = new PltPlotRenderingEventArgs(this, mpPlotBase);
                // Handlers may cancel here; the method then returns before validation and before
                // any change to a drawing, with Canceled true.
                lvpConnector.OnPlottingRendering(lvpRenderingEventArgs);
                if (lvpRenderingEventArgs.Cancel)
                {
                    mCanceled = true;
                    lvpRenderingCanceledEventArgs = new PltPlotRenderingCanceledEventArgs(this, mpPlotBase);
                    lvpConnector.OnPlottingRenderingCanceled(lvpRenderingCanceledEventArgs);
                    return;
                }

                this.NotifyListener(PltResources.Instance.GetString("msg_InspectingAndValidatingPlot"));
                // Throws PlotDataInvalidException on the first validation error, before any
                // drawing is opened.
                this.ValidatePlot();

                this.NotifyListener(2);

                // Get the PlotDwg (create if necessary)
                if (null == mPlotDwg ||
                    RenderingModeOptions.ReuseDrawing != (mGlobalRenderingSettings & RenderingModeOptions.ReuseDrawing))
                {
                    this.NotifyListener(string.Format(PltResources.Instance.GetString("msg_RenderingIntoNewDwg"), lvCurrentPlotName));
                    mPlotDwg = lvpConnector.OpenNewPlotDwg(mpPlotBase);
                }

                this.NotifyListener(PltResources.Instance.GetString("msg_PreparingDisplayData"), 5);

                lvpDoc = this.PlotDwg.QuadatorDocument;
                lvpDb = lvpDoc.Database;
                lvpConnector.ActiveDocument = lvpDoc;

                // The undo state is saved in fields so that Render can restore it even if a later
                // step throws.
                mUndoRecordingEnabled = lvpDb.UndoRecording;
                if (mUndoRecordingEnabled)
                {
                    lvpDb.DisableUndoRecording(true);
                }

                mpDbForUndoRecordingStatus = lvpDb;

                using (PltDocumentLocker lvpLock = new PltDocumentLocker(lvpDoc, false))
                {
                    lvpMdSvc = AcMapMapManagementService.GetInstance(lvpDoc.Database);
                    // Remembers the current map before drawing starts; InsertPlotMaps falls back
                    // to it when no other map is chosen.
                    lvpLastMphEditedMap = lvpMdSvc.CurrentMap;
                }

                // Write variables to the drawing
                lvpVariableHelper = new PlotTBVariableHelper();
                // Default variables are handed to TbVariableInitializing handlers, which may
                // change them or cancel writing them.
                lvNewVariables = lvpVariableHelper.GetDefaultTBVariables(this.PlotBase);

                lvpVarEventArgs = new TbVariablePlotEventArgs(lvNewVariables);
                this.NotifyListener(lvpVarEventArgs);

                if (!lvpVarEventArgs.Cancel)
                {
                    lvpVariableHelper.WriteTBVariable(lvpIPlotConnection.Connection, lvpVarEventArgs.Variables);
                }

                // Turns overrules on and clears old overrules of this document before any blocks
                // are inserted.
                this.PrepareAutoCadGraphicsGeneration();

                // detach external drawings if not in debug mode
                if (RenderingModeOptions.RetainExtInBlockDefMode != (mGlobalRenderingSettings & RenderingModeOptions.RetainExtInBlockDefMode))
                {
                    // The drawing stays attached only when RetainExtInBlockDefMode is set.
                    lvpConnector.DetachPlotDwg(mPlotDwg);
                }

                lvpGeneratedMaps = null;
                // Returns the maps keyed by feature id and fills lvpGeneratedMaps with the maps
                // whose coordinate system differs from the document's.
                lvpAttachedMphMapsMap = this.DrawPlotDisplayModel(ref lvpGeneratedMaps);

                // Create block definitions for all external plot drawings
                using (lvpExternalDrawingRepository = new PltExternalDrawingRepository(this.PlotDwg))
                {
                    // Each map in a foreign coordinate system becomes an inserted block; these
                    // references decide the viewports and layer freezing later.
                    lvpBlockRefsMphMapMap = this.InsertExtDrawings(lvpExternalDrawingRepository, lvpAttachedMphMapsMap, lvpGeneratedMaps);

                    bool lvInsertMphAsAutocadBlock =
                        (RenderingModeOptions.InsertGeneratedMphsAsAutoCadDrawings ==
                         (mGlobalRenderingSettings & RenderingModeOptions.InsertGeneratedMphsAsAutoCadDrawings));

                    if (lvInsertMphAsAutocadBlock)
                    {
                        // Preview blocks for the maps, placed over the plot's map; an empty map is
                        // used when the option is off so the later steps need no null checks.
                        lvpPreviewBlockRefsMap = this.InsertExtDrawings(lvpExternalDrawingRepository, lvpAttachedMphMapsMap);
                    }
                    else
                    {
                        lvpPreviewBlockRefsMap = new HashMap<IPlotMap, PltDisplayModelMapBlockRefDescriptor>();
                    }

                    if (RenderingModeOptions.ApplyPlotDwgRotation == (mGlobalRenderingSettings & RenderingModeOptions.ApplyPlotDwgRotation))
                    {
                        this.NotifyListener(PltResources.Instance.GetString("msg_ApplyingDwgRotation"), 75);
                        this.mPlotDwg.PlotUcsView = true;
                    }
                    else
                    {
                        this.NotifyListener(PltResources.Instance.GetString("msg_LeaveCurrentDwgRotationUntouched"), 75);
                    }

                    this.NotifyListener(PltResources.Instance.GetString("msg_CreatingLayout"));

                    lvpPlotLayout = null;

                    // Create paperspace layout (optional)
                    if (this.CreatePaperspaceLayout)
                    {
                        // Builds the layout and one viewport per map, using the block references
                        // to know which maps are shown as blocks.
                        lvpPlotLayout = this.CreatePaperspaceLayout2(lvpAttachedMphMapsMap, lvpBlockRefsMphMapMap);

                        if (RenderingModeOptions.ArrangeLayoutDrawOrder == (mGlobalRenderingSettings & RenderingModeOptions.ArrangeLayoutDrawOrder))
                        {
                            this.ArrangeLayoutDrawOrder(lvpPlotLayout);
                        }
                    }

                    this.NotifyListener(85);

                    // Create Entities in paperspace
                    this.DrawLayoutEntities(lvpPreviewBlockRefsMap, lvpBlockRefsMphMapMap, lvpPlotLayout);

                    this.NotifyListener(PltResources.Instance.GetString("msg_RegeneratingDwgContent"));

                    // Chooses which map is current after rendering.
                    this.InsertPlotMaps(lvpAttachedMphMapsMap, lvpLastMphEditedMap);

                    // Final touches:
                    bool lvSwitchToLayout =
                        (null != lvpPlotLayout &&
                         this.SwitchToLayout);

                    // Stays in the layout only when one was created and SwitchToLayout is true;
                    // otherwise model space is shown.
                    this.PlotDwg.SwitchView(!lvSwitchToLayout);

                    // regenerate drawing only if necessary
                    bool lvRegen = (0 != lvpBlockRefsMphMapMap.Count || 0 != lvpPreviewBlockRefsMap.Count);

                    // A full regeneration is requested only when blocks were inserted, since only
                    // they carry overruled graphics.
                    this.PlotDwg.FullRegen(lvRegen);

                    this.NotifyListener(PltResources.Instance.GetString("msg_FinishRendering"), 100);

                    if (this.MarkPlotRendered)
                    {
                        // Releases the plot's InUse flag only when MarkPlotRendered was set before
                        // rendering.
                        mpPlotBase.InUse = false;
                    }

                    lvpRenderedEventArgs = new PltPlotRenderedEventArgs(mPlotDwg);
                    lvpConnector.OnPlottingRendered(lvpRenderedEventArgs);
                }
            }
            finally
            {
                if (null != lvpOwnedProgressBar)
                {
                    lvpOwnedProgressBar.Dispose();
                    mPltProgressBar = null;
                }
            }
        }


        private
        void ValidatePlot()
        {
            Renritor.Plot.Data.Validation.IAttributeValidator lvpAttValidator = null;
            IEnumerator<string> lvpErrorsEnum = null;
            string lvErrReport = null;

            lvpAttValidator = Renritor.Plot.Data.Validation.ValidatorFactory.CreateAttributeValidator(mpPlotBase);

            // Checks all attributes, not only modified ones, and stops at the first error.
            lvpAttValidator.ModifiedOnly = false;
            lvpAttValidator.AbortOnFirstError = true;

            lvpAttValidator.ValidateEntity();

            using (lvpErrorsEnum = lvpAttValidator.ValidationErrors.GetEnumerator())
            {
                // Only the first error is reported, in the exception message.
                if (lvpErrorsEnum.MoveNext())
                {
                    lvErrReport = lvpErrorsEnum.Current;

                    throw new PlotDataInvalidException(lvErrReport); 
                }
            }
        }

        private
        IDictionary<long, AcMapMap> DrawPlotDisplayModel(ref IList<KeyValuePair<IPlotMap, IDisplayModelMap>> generatedMapPair)
        {
            IPlotDisplayModelInfo lvpDmInfo = null;
            IDisplayModelMap lvpPltDmMap = null;
            IDisplayModel lvpDisplayModel = null;
            DisplayModelMapLayerType[] lvpDmMapLayers = null;
            AcMapMap lvNewMphAcMap = null;
            AcMapMap lvpPlotAcMap = null;
            IDictionary<long, AcMapMap> lvpAssociatedDmMaps = null;
            List<KeyValuePair<IDisplayModelMap, long>> lvpPltDmMphDmMapPairs = null;
            long lvPlotId;
            bool lvCurrentMapUsed;

            generatedMapPair = new List<KeyValuePair<IPlotMap, IDisplayModelMap>>();

            Database lvpDb = this.PlotDwg.QuadatorDocument.Database;

            using (PltDocumentLocker lvMdSetLock = new PltDocumentLocker(this.PlotDwg.QuadatorDocument))
            {
                // The plot's own feature id keys its map in the returned dictionary; it is added
                // with a null map first and may be replaced below.
                lvPlotId = mpPlotBase.Feature.FID;

                lvpAssociatedDmMaps = new Dictionary<long, AcMapMap>();

                lvpPltDmMphDmMapPairs = new List<KeyValuePair<IDisplayModelMap, long>>();

                lvpAssociatedDmMaps.Add(lvPlotId, null);

                // Three ways to get the plot's map: load its display model, create a bare map with
                // SuppressDmMapLayers, or create a bare map unless SuppressAcMapMap is set; with
                // none of them the entry stays null.
                if (this.LoadPlotDisplayModel)
                {
                    lvpDmInfo = this.mpPlotBase.DisplayModel;

                    this.NotifyListener(string.Format(PltResources.Instance.GetString("msg_LoadingPlotDisplayModel"), lvpDmInfo.DisplayModel));

                    lvpDisplayModel = PltApiUtils.LoadDisplayModel(lvpDmInfo.DisplayModel, this.DisplayModelLookupRepositories);

                    // If the display model holds a single map, it is taken whatever
                    // DisplayModelMap names.
                    lvpPltDmMap = this.GetMapFromDisplayModel(lvpDisplayModel, lvpDmInfo.DisplayModelMap);

                    if (null == lvpPltDmMap)
                        throw new PlotDataInvalidException(string.Format(
                            PltResources.Instance.GetString("error_PlotDisplayModelUnknownMap"),
                            this.mpPlotBase.Name));

                    // The plot's display model map takes the document's coordinate system, so it
                    // is never drawn as a foreign block.
                    this.SetCoordinateSystem(lvpPltDmMap);

                    PltApiUtils.ApplyPlotFilter(mpPlotBase, lvpPltDmMap, null);

                    lvpDmMapLayers = ((DisplayModelMapType)lvpPltDmMap.Definition).DisplayModelMapLayer;
                    // The document's feature source, over the connection's database, is defined in the library.
                    PltApiUtils.SetResource(new MgResourceIdentifier(this.mpPlotBase.Connection.Connection.DocumentName),
                                            this.mpPlotBase.Connection.Connection.DocumentFeatureSource);
                    for (int i = 0; i < lvpDmMapLayers.Length; i++)
                    {
                        DisplayModelMapLayerType lvLayer = lvpDmMapLayers[i];

                        lvLayer.FeatureSourceResourceId = this.mpPlotBase.Connection.Connection.DocumentName;
                    }

                    // The plot's display model map is queued first; PreparePlotMapList relies on
                    // this when merging the main map into it.
                    lvpPltDmMphDmMapPairs.Add(new KeyValuePair<IDisplayModelMap, long>(lvpPltDmMap, lvPlotId));

                    this.NotifyListener(new DisplayModelMapLoadedEventArgs(this.PlotBase, lvpPltDmMap));
                }
                else if (RenderingModeOptions.SuppressDmMapLayers == (RenderingModeOptions.SuppressDmMapLayers & mGlobalRenderingSettings))
                {
                    this.NotifyListener(PltResources.Instance.GetString("msg_SkippingPlotDisplayModel"));
                    // This map is kept only in the dictionary; it is not passed on to
                    // PreparePlotMapList, so maps without a display model get maps of their own.
                    lvNewMphAcMap = PltApiUtils.CreateUniqueMap(lvpDb);
                    lvNewMphAcMap.SetTbFeatureId(this.PlotDwg.QuadatorDocument, lvPlotId);
                    lvpAssociatedDmMaps[lvPlotId] = lvNewMphAcMap;
                }
                else if (RenderingModeOptions.SuppressAcMapMap != (RenderingModeOptions.SuppressAcMapMap & mGlobalRenderingSettings))
                {
                    // create a plot display model:
                    this.NotifyListener(PltResources.Instance.GetString("msg_SkippingPlotDisplayModel"));
                    lvpPlotAcMap = PltApiUtils.CreateUniqueMap(lvpDb);
                    lvpPlotAcMap.SetTbFeatureId(this.PlotDwg.QuadatorDocument, lvPlotId);
                    // This map is passed on and reused by AssignAcMapMap for maps without a
                    // display model, unless ExtractSpatialQuantity forces new maps.
                    lvpAssociatedDmMaps[lvPlotId] = lvpPlotAcMap;
                }

                // Returns true when an explicitly assigned map is the current map; the current map
                // is then not handed to the generator.
                lvCurrentMapUsed = this.PreparePlotMapList(lvpPlotAcMap, lvpAssociatedDmMaps, lvpPltDmMphDmMapPairs, generatedMapPair);

                this.NotifyListener(15);
            }

            // Draws all queued display model maps and writes the resulting maps into
            // lvpAssociatedDmMaps under their feature ids.
            this.DrawDisplayModelMaps(!lvCurrentMapUsed, lvpAssociatedDmMaps, lvpPltDmMphDmMapPairs, generatedMapPair);

            if (null != generatedMapPair && 0 != generatedMapPair.Count)
            {
                this.NotifyListener(PltResources.Instance.GetString("msg_CreatingMapsForMphs"));
            }

            // Create associated maps for the generated MPH display model maps
            foreach (KeyValuePair<IPlotMap, IDisplayModelMap> lvPair in generatedMapPair)
            {
                // Maps in a foreign coordinate system get an empty map of their own here; their
                // content is inserted later as a block.
                long lvMapId = lvPair.Key.Feature.FID;

                AcMapMap lvMphAcMap = PltApiUtils.CreateMapForDocument(this.PlotDwg.QuadatorDocument);
                lvMphAcMap.SetTbFeatureId(this.PlotDwg.QuadatorDocument, lvMapId);

                lvpAssociatedDmMaps.Add(lvMapId, lvMphAcMap);
            }

            return lvpAssociatedDmMaps;
        }


        private
        void DrawDisplayModelMaps(bool addCurrentMap,
            IDictionary<long, AcMapMap> associatedDmMaps,
            List<KeyValuePair<IDisplayModelMap, long>> plotDmGenerationIds,
            IList<KeyValuePair<IPlotMap, IDisplayModelMap>> generatedMaps)
        {
            List<IDisplayModelMap> lvDmMaps = new List<IDisplayModelMap>();
            int lvLayerCount = 0;
            IGraphicsGenerator lvpGenerator = null;
            EventHandler<GraphicsGeneratorLayerEventArgs> lvpLayerHandler = null;
            MapAddedHandler lvpMapAddedHandler = null;
            AcMapMapManagementService lvpMdSvc = null;
            List<AcMapMap> lvAddedMaps = null;
            MultiHashMap<IDisplayModelMap, string, List<string>> lvDrawnMaps = null;
            bool lvZoomAfterDraw;

            foreach (KeyValuePair<IDisplayModelMap, long> lvPair in plotDmGenerationIds)
            {
                lvDmMaps.Add(lvPair.Key);
                // The total layer count drives the per-layer progress steps.
                lvLayerCount = lvLayerCount + lvPair.Key.Layers.Count;
            }

            bool lvHasGeneratedMaps = (null != generatedMaps && generatedMaps.Count > 0);
            bool lvInsertAsBlocks = (RenderingModeOptions.InsertGeneratedMphsAsAutoCadDrawings ==
                                     (mGlobalRenderingSettings & RenderingModeOptions.InsertGeneratedMphsAsAutoCadDrawings));
            // The 75 percent mark is split over one, two or three stages: drawing only, drawing
            // plus blocks, or drawing plus blocks plus previews.
            bool lvSingleStep = (!lvHasGeneratedMaps && !lvInsertAsBlocks);
            bool lvThreeSteps = (lvHasGeneratedMaps && lvInsertAsBlocks);

            lvpGenerator = GraphicsGeneratorFactory.Instance;

            try
            {
                if (null != mPltProgressBar)
                {
                    int lvProgressStart = mPltProgressBar.ProgressPercentage;

                    this.mMphAutoHandlingCurrentMphCount = lvLayerCount;
                    this.mMphAutoHandlingTotalMphCount = lvLayerCount;
                    this.mMphAutoHandlingLastProgressValue = lvProgressStart;

                    // Example: progress at 15 leaves 60; the drawing stage gets 60 in one step, 20
                    // in three steps, or 30 in two steps.
                    int lvRestPercentage = 75 - lvProgressStart;

                    if (lvSingleStep)
                    {
                        this.mMphAutoHandlingLastMphCount = lvRestPercentage;
                    }
                    else if (lvThreeSteps)
                    {
                        this.mMphAutoHandlingLastMphCount = lvRestPercentage / 3;
                    }
                    else
                    {
                        this.mMphAutoHandlingLastMphCount = lvRestPercentage / 2;
                    }

                    // The layer handler only runs with a progress bar, so its counters are set
                    // only then.
                    lvpLayerHandler = new EventHandler<GraphicsGeneratorLayerEventArgs>(this.NotifyListenerAboutLayersBeingAthe);
                    lvpGenerator.LayerGenerating += lvpLayerHandler;
                }

                lvZoomAfterDraw = lvpGenerator.ZoomAfterDraw;
                lvpMdSvc = AcMapMapManagementService.GetInstance(this.PlotDwg.QuadatorDocument.Database);
                lvAddedMaps = new List<AcMapMap>();

                try
                {
                    // Zooming is turned off while drawing and restored in the finally block below.
                    lvpGenerator.ZoomAfterDraw = false;

                    lvpMapAddedHandler = new MapAddedHandler(this.QueryMapHasBeenAdded);
                    // Every map created by the generator is caught through MapAdded and collected
                    // into lvAddedMaps.
                    lvpMdSvc.MapAdded += lvpMapAddedHandler;

                    if (addCurrentMap)
                    {
                        using (PltDocumentLocker lvpLock = new PltDocumentLocker(this.PlotDwg.QuadatorDocument, false))
                        {
                            // The current map is added to the list so its feature id is reset with
                            // the new maps below.
                            lvAddedMaps.Add(lvpMdSvc.CurrentMap);
                        }
                    }

                    this.NotifyListener(lvAddedMaps);

                    // Returns, per display model map, the names of the maps that were drawn for
                    // it.
                    lvDrawnMaps = lvpGenerator.DrawMapsToDwg(lvDmMaps, mPlotDwg.QuadatorDocument, addCurrentMap);
                }
                finally
                {
                    lvpGenerator.ZoomAfterDraw = lvZoomAfterDraw;

                    this.ForgetListener(lvAddedMaps);

                    if (null != lvpMapAddedHandler)
                    {
                        lvpMdSvc.MapAdded -= lvpMapAddedHandler;
                    }

                    foreach (AcMapMap lvAddedMap in lvAddedMaps)
                    {
                        // All new maps and the current map first lose their feature id (-1); the
                        // loop below gives back the id only to maps matched to a display model.
                        lvAddedMap.SetTbFeatureId(this.PlotDwg.QuadatorDocument, -1L);
                    }
                }

                // Moves the progress to the end of the drawing stage, for example 15 + 60 = 75 in
                // the single-stage case.
                this.NotifyListener(PltResources.Instance.GetString("msg_DmRenderingDoneRetrievingMaps"),
                                    this.mMphAutoHandlingLastProgressValue + this.mMphAutoHandlingLastMphCount);
            }
            finally
            {
                if (null != lvpLayerHandler)
                {
                    lvpGenerator.LayerGenerating -= lvpLayerHandler;
                }

                // Back to -1 so layer events arriving later are ignored.
                this.mMphAutoHandlingTotalMphCount = -1;
                this.mMphAutoHandlingCurrentMphCount = -1;
                this.mMphAutoHandlingLastProgressValue = -1;
                this.mMphAutoHandlingLastMphCount = -1;
            }

            using (PltDocumentLocker lvpLock = new PltDocumentLocker(this.PlotDwg.QuadatorDocument, false, false))
            {
                foreach (IDisplayModelMap lvDmMap in lvDmMaps)
                {
                    ICollection<string> lvMapNames = lvDrawnMaps[lvDmMap];

                    // Pairs are taken from the front in the same order as lvDmMaps, so the list
                    // ends up empty and the i-th map gets the i-th feature id.
                    long lvFeatureId = plotDmGenerationIds[0].Value;
                    plotDmGenerationIds.RemoveAt(0);

                    string lvMapName = null;

                    using (IEnumerator<string> lvEnum = lvMapNames.GetEnumerator())
                    {
                        if (lvEnum.MoveNext())
                        {
                            // Only the first drawn map name is used for each display model map.
                            lvMapName = lvEnum.Current;
                        }
                    }

                    AcMapMapCollection lvMaps = AcMapMapManagementService.GetInstance(this.PlotDwg.QuadatorDocument.Database).GetMaps();
                    AcMapMap lvDrawnMap = (AcMapMap)lvMaps.GetItem(lvMapName);

                    // The used name is removed so a second occurrence of the same display model
                    // map takes the next name.
                    lvDrawnMaps.DeleteValue(lvDmMap, lvMapName);

                    // Overwrites the null placeholder set for this feature id earlier.
                    associatedDmMaps[lvFeatureId] = lvDrawnMap;
                    lvDrawnMap.SetTbFeatureId(this.PlotDwg.QuadatorDocument, lvFeatureId);
                }
            }
        }


        private
        bool PreparePlotMapList(AcMapMap plotAcMap,
            IDictionary<long, AcMapMap> lvpAssociatedDmMaps,
            List<KeyValuePair<IDisplayModelMap, long>> lvpPlotDmGenerationIds,
            IList<KeyValuePair<IPlotMap, IDisplayModelMap>> generatedMaps)
        {
            IPlotDisplayModelInfo lvDmInfo = null;
            IDisplayModel lvDisplayModel = null;
            IDisplayModelMap lvMphDmMap = null;
            AcMapMap lvAssignedMap = null;
            AcMapMap lvCurrentMap = null;
            long lvDrawIndex;
            long lvMphFid;
            bool lvCurrentMapUsed = false;
            bool lvIsMainMap = false;

            long lvPlotId = mpPlotBase.Feature.FID;

            lvCurrentMap = AcMapMapManagementService.GetInstance(this.PlotDwg.QuadatorDocument.Database).CurrentMap;

            // ExtractSpatialQuantity forces a new map for every map without a display model,
            // RetainExtInBlockContext applies spatial filters, and SuppressAcMapMap merges the
            // main map into the plot's display model map.
            bool lvForceNewMap = (RenderingModeOptions.ExtractSpatialQuantity ==
                                  (mGlobalRenderingSettings & RenderingModeOptions.ExtractSpatialQuantity));

            bool lvApplyFilter = (RenderingModeOptions.RetainExtInBlockContext ==
                                  (mGlobalRenderingSettings & RenderingModeOptions.RetainExtInBlockContext));

            bool lvMergeMainMap = (RenderingModeOptions.SuppressAcMapMap ==
                                   (mGlobalRenderingSettings & RenderingModeOptions.SuppressAcMapMap));

            int lvcMphLength = mpPlotBase.Maps.Count;

            if (0 == lvcMphLength)
            {
                // No maps: the current map is reported unused, so the generator is given the
                // current map.
                this.NotifyListener(PltResources.Instance.GetString("msg_NoMapsToRender"), 15);
                return lvCurrentMapUsed;
            }

            int lvProgressIncrement = 0;
            if (0 < lvcMphLength &&
                null != mPltProgressBar)
            {
                int lvProgressStart = mPltProgressBar.ProgressPercentage;
                int lvRestPercentage = 15 - lvProgressStart;

                // Spreads the range up to 15 percent evenly; example: at 5 with 4 maps, each
                // non-main map adds (15 - 5) / 4 = 2 (integer).
                lvProgressIncrement = (int)((double)lvRestPercentage / lvcMphLength);
            }

            foreach (IPlotMap lvMph in mpPlotBase.Maps)
            {
                lvDrawIndex = lvMph.DrawIndex;
                lvMphFid = lvMph.Feature.FID;

                // The map with draw index 0 is treated as the main map.
                lvIsMainMap = (0L == lvDrawIndex);

                if (!lvIsMainMap)
                {
                    this.NotifyListenerIncrement(lvProgressIncrement);
                }

                this.NotifyListener(string.Format(PltResources.Instance.GetString("msg_InspectingMph"), lvDrawIndex));

                // Checked first, so an explicit association wins over the not-to-load setting and
                // over the capture state.
                if (mMapsToLoadDmWith.TryGetValue(lvDrawIndex, ref lvAssignedMap))
                {
                    lvpAssociatedDmMaps.Add(lvMphFid, lvAssignedMap);

                    // Names are compared ordinally; once matched the flag stays true.
                    if (!lvCurrentMapUsed && lvCurrentMap.Name.Equals(lvAssignedMap.Name, StringComparison.Ordinal))
                    {
                        lvCurrentMapUsed = true;
                    }
                }
                else if (mMapsNotToLoadDmMap.Contains(lvDrawIndex))
                {
                    // A main map merged into the plot gets no map of its own.
                    if (!lvIsMainMap || !lvMergeMainMap)
                    {
                        this.AssignAcMapMap(lvpAssociatedDmMaps, lvMphFid, ref plotAcMap, lvForceNewMap);
                    }
                }
                else if (false == lvMph.IsCaptureDefined(CaptureDefinitions.All))
                {
                    if (!lvIsMainMap || !lvMergeMainMap)
                    {
                        this.AssignAcMapMap(lvpAssociatedDmMaps, lvMphFid, ref plotAcMap, lvForceNewMap);
                    }
                }
                else
                {
                    lvDmInfo = lvMph.DisplayModel;

                    this.NotifyListener(string.Format(PltResources.Instance.GetString("msg_LoadingMphDisplayModel"), lvDrawIndex));

                    // Loading or lookup failures are not caught here; an unknown map name throws
                    // MapPlaceHolderInvalidException.
                    lvDisplayModel = PltApiUtils.LoadDisplayModel(lvDmInfo.DisplayModel);

                    lvMphDmMap = this.GetMapFromDisplayModel(lvDisplayModel, lvDmInfo.DisplayModelMap);

                    if (null == lvMphDmMap)
                        throw new MapPlaceHolderInvalidException(lvMph, InvalidMapPlaceHolderConfigType.DisplayModelMap);

                    if (lvIsMainMap)
                    {
                        // The main map always takes the document's coordinate system.
                        this.SetCoordinateSystem(lvMphDmMap);

                        if (lvMergeMainMap)
                        {
                            if (lvApplyFilter)
                            {
                                PltApiUtils.ApplyPlotFilter(mpPlotBase, lvMphDmMap, lvMph.PlotCapture);
                            }

                            if (lvpPlotDmGenerationIds.Count > 0)
                            {
                                KeyValuePair<IDisplayModelMap, long> lvFirst = lvpPlotDmGenerationIds[0];

                                // Merging needs the plot's display model map as the first queued
                                // entry; any other first entry is rejected.
                                if (lvFirst.Value == mpPlotBase.Feature.FID)
                                {
                                    lvFirst.Key.Merge(lvMphDmMap);
                                }
                                else
                                {
                                    throw new NotImplementedException("Unsupported configuration - first list entry has to be the plot's display model");
                                }
                            }
                            else
                            {
                                // Without a plot display model, the main map's display model map
                                // takes the plot's place and is stored under the plot's feature
                                // id.
                                lvpPlotDmGenerationIds.Add(new KeyValuePair<IDisplayModelMap, long>(lvMphDmMap, lvPlotId));
                            }
                        }
                        else
                        {
                            // A null placeholder that DrawDisplayModelMaps fills with the drawn
                            // map.
                            lvpAssociatedDmMaps.Add(lvMphFid, null);
                            lvpPlotDmGenerationIds.Add(new KeyValuePair<IDisplayModelMap, long>(lvMphDmMap, lvMphFid));

                            if (lvApplyFilter)
                            {
                                PltApiUtils.ApplySpatialFilterToPlotMap(lvMph, lvMphDmMap);
                            }
                        }
                    }
                    else
                    {
                        // Maps in the document's coordinate system are drawn directly; others are
                        // drawn later as external drawing blocks.
                        if (this.CoordinateSystemMatches(lvMphDmMap))
                        {
                            lvpAssociatedDmMaps.Add(lvMphFid, null);

                            if (lvApplyFilter)
                            {
                                PltApiUtils.ApplySpatialFilterToPlotMap(lvMph, lvMphDmMap);
                            }

                            lvpPlotDmGenerationIds.Add(new KeyValuePair<IDisplayModelMap, long>(lvMphDmMap, lvMphFid));
                        }
                        else
                        {
                            if (lvApplyFilter)
                            {
                                PltApiUtils.ApplySpatialFilterToPlotMap(lvMph, lvMphDmMap);
                            }

                            generatedMaps.Add(new KeyValuePair<IPlotMap, IDisplayModelMap>(lvMph, lvMphDmMap));
                        }

                        this.NotifyListener(new DisplayModelMapLoadedEventArgs(lvMph, lvMphDmMap));
                    }
                }
            }

            return lvCurrentMapUsed;
        }


        private
        bool CoordinateSystemMatches(IDisplayModelMap dmMap)
        {
            string lvDocumentCoordSys = null;
            string lvMapCoordSys = null;

            lvDocumentCoordSys = this.GetCurrentCoordinateSystemWKT();
            lvMapCoordSys = ((DisplayModelMapType)dmMap.Definition).CoordinateSystem;

            // Coordinate system names are compared with the codes comparer rather than by plain
            // string equality.
            return Renritor.CoordinateSystem.API.CodeEqualityComparer.Instance.Equals(lvDocumentCoordSys, lvMapCoordSys);
        }


        private
        IDisplayModelMap GetMapFromDisplayModel(IDisplayModel displayModel, string mapName)
        {
            // A single map is returned whatever its name; otherwise lookup is by name.
            if (displayModel.Maps.Count == 1)
            {
                return displayModel.Maps[0];
            }

            return displayModel[mapName];
        }


        private
        void SetCoordinateSystem(IDisplayModelMap dmMap)
        {
            // Uses the cached name of the document's coordinate system, or an empty string if the
            // connection has none.
            string lvCoordSys = this.GetCurrentCoordinateSystemWKT();

            ((DisplayModelMapType)dmMap.Definition).CoordinateSystem = lvCoordSys;
        }


        private
        void AssignAcMapMap(IDictionary<long, AcMapMap> associatedDmMaps, long featureId, ref AcMapMap acMap, bool forceNewMap)
        {
            AcMapMap lvMap = null;

            // With forceNewMap every call creates a new map; otherwise the passed map is shared,
            // and a null map makes a new one for this feature.
            if (forceNewMap)
            {
                lvMap = PltApiUtils.CreateUniqueMap(this.PlotDwg.QuadatorDocument.Database);
            }
            else
            {
                lvMap = acMap;

                if (null == lvMap)
                {
                    lvMap = PltApiUtils.CreateUniqueMap(this.PlotDwg.QuadatorDocument.Database);
                }
            }

            // Tags the map with the feature id so it can be found from the plot feature.
            lvMap.SetTbFeatureId(this.PlotDwg.QuadatorDocument, featureId);

            // Replaces an existing entry, for example the null placeholder, instead of failing on
            // a duplicate key.
            if (!associatedDmMaps.ContainsKey(featureId))
            {
                associatedDmMaps.Add(featureId, lvMap);
            }
            else
            {
                associatedDmMaps[featureId] = lvMap;
            }
        }


        private
        HashMap<IPlotMap, PltDisplayModelMapBlockRefDescriptor> InsertExtDrawings(PltExternalDrawingRepository blockDefRepository,
                                                                                        IDictionary<long, AcMapMap> quadatorDmMaps,
                                                                                        IList<KeyValuePair<IPlotMap, IDisplayModelMap>> dmMaps)
        {
            IPlotMap lvMphKey;
            IDisplayModelMap lvDmMap;

            HashMap<IPlotMap, PltDisplayModelMapBlockRefDescriptor> lvMphMapBlockRefsMap = null;

            PltDisplayModelMapBlockRefDescriptor lvNewBlockRefDescr = null;
            int lvMphCount = dmMaps.Count;

            lvMphMapBlockRefsMap = new HashMap<IPlotMap, PltDisplayModelMapBlockRefDescriptor>();

            if (0 == lvMphCount)
                return lvMphMapBlockRefsMap;

            int lvProgressStart = 0;
            int lvRestPercentage = 0;

            if (null != mPltProgressBar)
            {
                lvProgressStart = mPltProgressBar.ProgressPercentage;
                bool lvRetain = RenderingModeOptions.InsertGeneratedMphsAsAutoCadDrawings
                                ==
                                (RenderingModeOptions.InsertGeneratedMphsAsAutoCadDrawings & mGlobalRenderingSettings);

                // Blocks take the range up to 75 percent, halved when previews follow; example: at
                // 45 the range is 30, halved to 15, and 3 maps report 45, 50 and 55.
                lvRestPercentage = 75 - lvProgressStart;

                if (lvRetain)
                {
                    lvRestPercentage = lvRestPercentage / 2;
                }
            }


            int lvindex = 0;

            foreach (KeyValuePair<IPlotMap, IDisplayModelMap> lvPair in dmMaps)
            {
                lvMphKey = lvPair.Key;
                lvDmMap = lvPair.Value;

                NotifyListener(string.Format(PltResources.Instance.GetString("msg_CreatingMphAutoCadBlock"), lvMphKey.DrawIndex),
                               (int)(lvProgressStart + lvindex * ((double)lvRestPercentage / lvMphCount)));
                lvindex++;

                // Add the Plot DM Entities first:
                blockDefRepository.AddToRepository(lvMphKey, lvDmMap);
                blockDefRepository.InsertUnscaled(ref lvNewBlockRefDescr, lvMphKey, this.DisplayModelLookupRepositories);

                // Reactivates the drawing's document if the insertion left another document
                // active.
                if (this.PlotDwg.QuadatorDocument != Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument)
                    Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument = this.PlotDwg.QuadatorDocument;

                lvMphMapBlockRefsMap.Put(lvMphKey, lvNewBlockRefDescr);
            }

            return lvMphMapBlockRefsMap;
        }


        private
        HashMap<IPlotMap, PltDisplayModelMapBlockRefDescriptor> InsertExtDrawings(PltExternalDrawingRepository blockDefRepository,
                                                                                        IDictionary<long, AcMapMap> quadatorDmMaps)
        {
            HashMap<IPlotMap, PltDisplayModelMapBlockRefDescriptor> lvMphMapBlockRefsMap = null;
            PltDisplayModelMapBlockRefDescriptor lvNewBlockRefDescr = null;
            int lvPlotMphCount = PlotBase.Maps.Count;

            lvMphMapBlockRefsMap = new HashMap<IPlotMap, PltDisplayModelMapBlockRefDescriptor>();

            // Returns an empty result unless InsertGeneratedMphsAsAutoCadDrawings is set.
            if (RenderingModeOptions.InsertGeneratedMphsAsAutoCadDrawings
                !=
                (RenderingModeOptions.InsertGeneratedMphsAsAutoCadDrawings & mGlobalRenderingSettings))
            {
                return lvMphMapBlockRefsMap;
            }

            long lvPlotLgfgn = PlotBase.Feature.FID;
            AcMapMap lvAcMap;

            // Previews are placed into the plot's own map; without one there is nothing to attach
            // them to.
            if (false == quadatorDmMaps.TryGetValue(lvPlotLgfgn, out lvAcMap) || null == lvAcMap)
            {
                return lvMphMapBlockRefsMap;
            }

            bool lvIncludeChildLayers = (RenderingModeOptions.RetainExtInBlockContext
                                     ==
                                     (mGlobalRenderingSettings & RenderingModeOptions.RetainExtInBlockContext));

            int lvProgressStart = 0;
            int lvRestPercentage = 0;
            // The main map is skipped, so one block fewer is needed; Math.Max avoids dividing by
            // zero with a single map.
            int lvcMphBlocksToBuild = Math.Max(1, lvPlotMphCount - 1);

            if (null != mPltProgressBar)
            {
                lvProgressStart = mPltProgressBar.ProgressPercentage;
                lvRestPercentage = 75 - lvProgressStart;
            }

            int lvindex = 0;

            foreach (IPlotMap lvMph in PlotBase.Maps)
            {
                // The main map (draw index 0) gets no preview.
                if (0 == lvMph.DrawIndex)
                    continue;

                this.NotifyListener(string.Format(PltResources.Instance.GetString("msg_CreatingMphBlockPreview"), lvMph.DrawIndex),
                                    (int)(lvProgressStart + lvindex * ((double)lvRestPercentage / lvcMphBlocksToBuild)));
                lvindex++;

                // Progress has already advanced, so maps without a complete capture definition
                // still count as one step.
                if (false == lvMph.IsCaptureDefined(CaptureDefinitions.All))
                    continue;

                // A block definition already built for a map, for example by the other
                // InsertExtDrawings overload, is reused.
                if (false == blockDefRepository.Contains(lvMph))
                {
                    blockDefRepository.AddToRepository(lvMph, lvIncludeChildLayers, DisplayModelLookupRepositories);
                }

                blockDefRepository.InsertAsPreview(ref lvNewBlockRefDescr, lvMph, lvAcMap, this.DisplayModelLookupRepositories);

                lvMphMapBlockRefsMap.Add(lvMph, lvNewBlockRefDescr);
            }

            return lvMphMapBlockRefsMap;
        }


        /// <summary>
        /// Makes the map that should be edited after rendering the current map of the drawing
        /// </summary>
        /// <param name="lvpAssociatedDmMaps"></param>
        /// <param name="lastMphEditedMap"></param>
        private
        void InsertPlotMaps(IDictionary<long, AcMapMap> lvpAssociatedDmMaps, AcMapMap lastMphEditedMap)
        {
            IPlotMap lvpMainMap = null;
            AcMapMap lvpAssociatedMap = null;
            AcMapMapManagementService lvpMdSvc = null;
            Database lvpDb = null;

            lvpDb = this.PlotDwg.QuadatorDocument.Database;

            lvpMdSvc = AcMapMapManagementService.GetInstance(lvpDb);

            using (PltDocumentLocker lvpLock = new PltDocumentLocker(this.PlotDwg.QuadatorDocument, false, false))
            {
                // An explicitly set CurrentMap wins; each branch returns early when the map is
                // already current, to avoid switching needlessly.
                if (null != this.mCurrentMap)
                {
                    if (lvpMdSvc.CurrentMap.Name.Equals(this.mCurrentMap.Name, StringComparison.Ordinal))
                        return;

                    lvpMdSvc.SetCurrentMap(mCurrentMap);
                    return;
                }

                lvpMainMap = this.PlotBase.MainMap;

                // Next choice: the map of the main map.
                if (null != lvpMainMap &&
                    lvpAssociatedDmMaps.TryGetValue(lvpMainMap.Feature.FID, out lvpAssociatedMap))
                {
                    if (lvpMdSvc.CurrentMap.Name.Equals(lvpAssociatedMap.Name, StringComparison.Ordinal))
                        return;

                    lvpMdSvc.SetCurrentMap(lvpAssociatedMap);
                    return;
                }

                long lvPlotId = this.PlotBase.Feature.FID;

                // Then the plot's own map, when the plot's display model was loaded or the main
                // map was merged into it.
                if (this.LoadPlotDisplayModel ||
                    RenderingModeOptions.SuppressAcMapMap == (mGlobalRenderingSettings & RenderingModeOptions.SuppressAcMapMap))
                {
                    lvpAssociatedMap = null;

                    if (lvpAssociatedDmMaps.TryGetValue(lvPlotId, out lvpAssociatedMap) &&
                        null != lvpAssociatedMap)
                    {
                        if (lvpMdSvc.CurrentMap.Name.Equals(lvpAssociatedMap.Name, StringComparison.Ordinal))
                            return;

                        lvpMdSvc.SetCurrentMap(lvpAssociatedMap);
                        return;
                    }
                }

                // Beware: MapGui changes the current map from window to window !
                if (lvpMdSvc.CurrentMap.Name.Equals(lastMphEditedMap.Name, StringComparison.Ordinal))
                    return;

                lvpMdSvc.SetCurrentMap(lastMphEditedMap);
            }
        }


        private
        void DrawLayoutEntities(HashMap<IPlotMap, PltDisplayModelMapBlockRefDescriptor> previewBlockRefs,
            HashMap<IPlotMap, PltDisplayModelMapBlockRefDescriptor> plotMaps,
            PltPlotLayout paperSpansetLayout)
        {
            // Nothing to do when neither map holds a block reference.
            if (((null == plotMaps) ||
                (0 == plotMaps.Count)) &&
                ((null == previewBlockRefs) ||
                (0 == previewBlockRefs.Count)))
                return;

            PltMapBlockOverruleController lvpMapPreviewControl = null;
            PltMapBlockOverruleController lvpPrtLyMphControl = null;
            PltDisplayModelMapBlockRefDescriptor lvBlockPrevewDescr = null;
            IPlotMap lvMph = null;
            Layout lvPrtLyLayout = null;
            Viewport lvPrtLyMphPlaceHolder = null;

            foreach (KeyValuePair<IPlotMap, PltDisplayModelMapBlockRefDescriptor> lvEntry in previewBlockRefs)
            {
                lvBlockPrevewDescr = new PltDisplayModelMapBlockRefDescriptor(lvEntry.Value);

                // A fresh descriptor is made for each controller, so the maps passed in are left
                // unchanged.
                PltDisplayModelMapBlockRefDescriptor lvBlockPrevewDescr2 = new PltDisplayModelMapBlockRefDescriptor(lvBlockPrevewDescr);
                lvpMapPreviewControl = new PltMapBlockOverruleController(this.PlotDwg.QuadatorDocument, lvBlockPrevewDescr2);
                // Previews are linked to model space and not to a layout viewport.
                lvpMapPreviewControl.AssociateWithModelSpace();
            }

            if (null == paperSpansetLayout)
            {
                foreach (KeyValuePair<IPlotMap, PltDisplayModelMapBlockRefDescriptor> lvEntry in plotMaps)
                {
                    lvBlockPrevewDescr = new PltDisplayModelMapBlockRefDescriptor(lvEntry.Value);

                    PltDisplayModelMapBlockRefDescriptor lvBlockPrevewDescr2 = new PltDisplayModelMapBlockRefDescriptor(lvBlockPrevewDescr);
                    lvpPrtLyMphControl = new PltMapBlockOverruleController(this.PlotDwg.QuadatorDocument, lvBlockPrevewDescr2);

                    // Without a layout, plot map blocks are linked to a null viewport id.
                    ObjectId lvMphVpId = ObjectId.Null;
                    lvpPrtLyMphControl.AssociateWithViewport(lvMphVpId);
                }
            }
            else
            {
                using (PltDocumentLocker lvpLocker = new PltDocumentLocker(this.PlotDwg.QuadatorDocument, false))
                {
                    using (Transaction lvpTrans = this.PlotDwg.QuadatorDocument.TransactionManager.StartTransaction())
                    {
                        // The layout is only read; the transaction is committed after the
                        // viewports have been looked up.
                        lvPrtLyLayout = paperSpansetLayout.OpenLayoutOrNull(OpenMode.ForRead);

                        foreach (KeyValuePair<IPlotMap, PltDisplayModelMapBlockRefDescriptor> lvEntry in plotMaps)
                        {
                            lvMph = lvEntry.Key;
                            lvBlockPrevewDescr = new PltDisplayModelMapBlockRefDescriptor(lvEntry.Value);

                            PltDisplayModelMapBlockRefDescriptor lvBlockPrevewDescr2 = new PltDisplayModelMapBlockRefDescriptor(lvBlockPrevewDescr);
                            lvpPrtLyMphControl = new PltMapBlockOverruleController(this.mPlotDwg.QuadatorDocument, lvBlockPrevewDescr2);

                            lvPrtLyMphPlaceHolder = paperSpansetLayout.FindViewportForMap(lvMph, lvPrtLyLayout);
                            if (null != lvPrtLyMphPlaceHolder)
                            {
                                ObjectId lvMphVpId = lvPrtLyMphPlaceHolder.ObjectId;
                                lvpPrtLyMphControl.AssociateWithViewport(lvMphVpId);
                            }
                            else
                            {
                                // A map without a viewport in the layout is linked to a null
                                // viewport id.
                                ObjectId lvMphVpId = ObjectId.Null;
                                lvpPrtLyMphControl.AssociateWithViewport(lvMphVpId);
                            }
                        }

                        lvpTrans.Commit();
                    }
                }
            }
        }


        private
        PltPlotLayout CreatePaperspaceLayout2(IDictionary<long, AcMapMap> plotMapMaps, HashMap<IPlotMap, PltDisplayModelMapBlockRefDescriptor> plotMapBlockRefs)
        {
            // Returns no layout when layouts are turned off; InternalRender treats null as no
            // layout.
            if (!this.CreatePaperspaceLayout)
                return null;

            PltDwgInspector lvInspector = new PltDwgInspector(this.PlotDwg.QuadatorDocument);
            // The plot layer is used for every viewport created below.
            LayerTableRecord lvQualityStrategyLayer = lvInspector.GetPlotLayer(true);

            PltPlotLayout lvPlotLayout = this.mPlotDwg.GetPlotLayout(true, mpPaper);

            // Switches to the layout view before the paper is reset and viewports are added.
            this.mPlotDwg.SwitchView(false);

            lvPlotLayout.ResetPaper(mPlotMarginOffsetX, mPlotMarginOffsetY);

            long lvPlotId = mpPlotBase.Feature.FID;

            // A copy of the user order, so appending the default order below does not change the
            // stored order.
            IList<IPlotEntity> lvPaperLevelOrder = this.LayoutRenderingOrder;

            IList<IPlotEntity> lvPlotsInOrder = this.GetPlotsInVisualLayerOrderList();

            // The default order is appended so entities missing from the user order still get a
            // viewport; duplicates are skipped by feature id below.
            foreach (IPlotEntity lvPlotMph in lvPlotsInOrder)
            {
                lvPaperLevelOrder.Add(lvPlotMph);
            }

            ICollection<long> lvRenderedPlotsSet = new Renritor.Collections.Generic.HashSet<long>();

            foreach (IPlotEntity lvRte in lvPaperLevelOrder)
            {
                if (null == lvRte)
                    continue;

                // Example: user order [map 2, plot] plus default [map 1, map 2, plot] yields
                // viewports for map 2, the plot, then map 1.
                if (lvRenderedPlotsSet.Contains(lvRte.Feature.FID))
                    continue;

                IPlotBase lvpIPlotBase = lvRte as IPlotBase;
                if (null != lvpIPlotBase)
                {
                    // The plot's entry is always looked up under the plot's own feature id; a null
                    // map there makes the overload below throw.
                    AcMapMap lvpMph = plotMapMaps[lvPlotId];
                    this.CreatePaperspaceLayoutMphPlaceHolder(lvPlotLayout, lvQualityStrategyLayer, lvpMph);
                    lvRenderedPlotsSet.Add(lvPlotId);
                    continue;
                }

                IPlotMap lvMph = lvRte as IPlotMap;
                if (null == lvMph)
                    continue;

                this.CreatePaperspaceLayoutMphPlaceHolder(lvPlotLayout, lvQualityStrategyLayer, lvMph, plotMapMaps, plotMapBlockRefs);
                lvRenderedPlotsSet.Add(lvMph.Feature.FID);
            }

            return lvPlotLayout;
        }


        private
        IList<IPlotEntity> GetPlotsInVisualLayerOrderList()
        {
            IList<IPlotEntity> lvPaperLevelOrder = new List<IPlotEntity>();

            foreach (IPlotMap lvMph in this.PlotBase.Maps)
            {
                lvPaperLevelOrder.Add(lvMph);
            }

            // The plot itself comes last, after all maps in the order Maps returns them.
            lvPaperLevelOrder.Add(this.PlotBase);

            return lvPaperLevelOrder;
        }


        private
        void SetDrawOrder(PltPlotLayout plotLayout,
                          Autodesk.AutoCAD.DatabaseServices.ObjectIdCollection drawOrderIds)
        {
            BlockTableRecord lvLayoutBtr = null;
            DrawOrderTable lvDrwOrdTbl = null;
            Database lvDb = null;

            using (PltDocumentLocker lvLock = new PltDocumentLocker(this.PlotDwg.QuadatorDocument, false))
            {
                Autodesk.AutoCAD.DatabaseServices.TransactionManager lvpTransMgr = this.PlotDwg.QuadatorDocument.TransactionManager;
                Transaction lvpOwnTrans = null;

                // Uses an open transaction if one exists and starts its own only otherwise; only
                // its own is committed and disposed.
                if (null == lvpTransMgr.TopTransaction)
                {
                    lvpOwnTrans = lvpTransMgr.StartTransaction();
                }

                try
                {
                    lvDb = PlotDwg.QuadatorDocument.Database;

                    plotLayout.OpenLayout(OpenMode.ForWrite, true);

                    lvpTransMgr.GetObject(lvDb.BlockTableId, OpenMode.ForRead);
                    lvLayoutBtr = (BlockTableRecord)lvpTransMgr.GetObject(plotLayout.QuadatorLayout.BlockTableRecordId, OpenMode.ForWrite);
                    ObjectId lvDrwOrdTblId = lvLayoutBtr.DrawOrderTableId;

                    lvDrwOrdTbl = (DrawOrderTable)lvpTransMgr.GetObject(
                        lvDrwOrdTblId,
                        OpenMode.ForWrite);

                    // Moves the given ids to the top of the layout's draw order in the given
                    // order.
                    lvDrwOrdTbl.SetRelativeDrawOrder(drawOrderIds);

                    if (null != lvpOwnTrans)
                    {
                        lvpOwnTrans.Commit();
                    }
                }
                finally
                {
                    if (null != lvpOwnTrans)
                    {
                        lvpOwnTrans.Dispose();
                    }
                }
            }
        }


        private
        void PrepareAutoCadGraphicsGeneration()
        {
            // Both overrules are turned on, and old map block overrules of this document are
            // cleared, so blocks from earlier renders get no stale overrules.
            PltMapBlockOverruleController.IsOverruling = true;
            PltMapBlockOverruleController.ClearOverrules(this.PlotDwg.QuadatorDocument);
            PltBackgroundHatchOverrule.IsOverruling = true;
            return;
        }


        /// <summary>
        /// Creates the viewport placeholder in the <see cref="PltPlotLayout"/> for the map of the plot itself
        /// </summary>
        /// <param name="paperspaceLayout"></param>
        /// <param name="plotModeLayer"></param>
        /// <param name="mph"></param>
        /// <exception cref="ArgumentNullException">if mph is NULL</exception>
        private
        void CreatePaperspaceLayoutMphPlaceHolder(PltPlotLayout paperspaceLayout, LayerTableRecord plotModeLayer, AcMapMap mph)
        {
            if (null == mph)
                throw new ArgumentNullException("layoutMap");

            PltPlotViewport lvpNewMph = paperspaceLayout.CreateMphViewport(mph, plotModeLayer);

            // Locked so viewport view changes do not move the plot's map.
            lvpNewMph.Locked = true;

            bool lvIsMergedIntoPlot;
            MeasuringUnit lvPlotUnit = this.GetPlotLengthUnit();

            this.SetViewportProperties(this.PlotBase, lvpNewMph, mph, lvPlotUnit);

            lvIsMergedIntoPlot = RenderingModeOptions.SuppressAcMapMap == (RenderingModeOptions.SuppressAcMapMap & mGlobalRenderingSettings);

            // When the main map is merged into the plot, the plot viewport keeps its layers
            // thawed.
            if (false == lvIsMergedIntoPlot)
            {
                lvpNewMph.FreezeAutoCadLayers(false, null, true);
            }

            return;
        }


        /// <summary>
        /// This method creates the <see cref="PltPlotViewport"/> placeholder in the <see cref="PltPlotLayout"/> for a given <see cref="IPlotMap"/>
        /// </summary>
        /// <param name="paperspaceLayout"></param>
        /// <param name="plotModeLayer"></param>
        /// <param name="mph"></param>
        /// <param name="lvpAssociatedMphMapsMap"></param>
        /// <param name="plotMapsBlockRefsMap"></param>
        private
        void CreatePaperspaceLayoutMphPlaceHolder(PltPlotLayout paperspaceLayout, LayerTableRecord plotModeLayer,
                                                    IPlotMap mph,
                                                    IDictionary<long, AcMapMap> lvpAssociatedMphMapsMap,
                                                    HashMap<IPlotMap, PltDisplayModelMapBlockRefDescriptor> plotMapsBlockRefsMap)
        {
            bool lvIsMainMap, lvMergedIntoPlot;
            AcMapMap lvpMph = null;
            PltDisplayModelMapBlockRefDescriptor lvBlockRefDescr = null;
            bool lvInPlotMapsBlockRefsMap;

            lvIsMainMap = (0L == mph.DrawIndex);

            lvMergedIntoPlot = (RenderingModeOptions.SuppressAcMapMap ==
                                (mGlobalRenderingSettings & RenderingModeOptions.SuppressAcMapMap));

            // A main map merged into the plot already appears in the plot's viewport.
            if (lvMergedIntoPlot && lvIsMainMap)
                return;

            // Maps without a map, for example those dropped because they merged, get no viewport.
            if (!lvpAssociatedMphMapsMap.TryGetValue(mph.Feature.FID, out lvpMph) || null == lvpMph)
                return;

            // Whether the map is shown as an inserted block changes how the viewport is built.
            lvInPlotMapsBlockRefsMap = plotMapsBlockRefsMap.TryGetValue(mph, ref lvBlockRefDescr);

            PltPlotViewport lvpNewMph = paperspaceLayout.CreateMphViewport(mph, plotModeLayer, lvpMph, lvInPlotMapsBlockRefsMap);
            lvpNewMph.Locked = true;

            MeasuringUnit lvPlotUnit = this.GetPlotLengthUnit();

            this.SetViewportProperties(mph, lvpNewMph, lvpMph, lvPlotUnit);

            // The main map's viewport keeps all its layers; only other maps freeze layers.
            if (lvIsMainMap)
                return;

            ObjectIdCollection lvRefLayerIds;

            if (null != lvBlockRefDescr)
            {
                // Layers of the map's block reference are passed to the freeze call; null when the
                // map has no block.
                lvRefLayerIds = lvBlockRefDescr.AllRefLayerIds;
            }
            else
            {
                lvRefLayerIds = null;
            }

            lvpNewMph.FreezeAutoCadLayers(false, lvRefLayerIds, true);

            return;
        }


        #region notification methods

        private
        void NotifyListener(TbVariablePlotEventArgs e)
        {
            this.raise_TbVariableInitializing(this, e);
            return;
        }


        private
        void NotifyListener(DisplayModelMapLoadedEventArgs e)
        {
            this.raise_DisplayModelMapLoaded(this, e);
            return;
        }


        private
        void NotifyListenerAboutLayersBeingAthe(object sender, Renritor.Display.GraphicsGeneration.GraphicsGeneratorLayerEventArgs e)
        {
            if (null == mPltProgressBar)
                return;

            // All four counters must be positive; outside DrawDisplayModelMaps they are -1, and a
            // drawing stage that starts at 0 percent also yields no layer messages.
            if (0 >= this.mMphAutoHandlingTotalMphCount ||
                0 >= this.mMphAutoHandlingCurrentMphCount ||
                0 >= this.mMphAutoHandlingLastProgressValue ||
                0 >= this.mMphAutoHandlingLastMphCount)
                return;

            int lvProgressIncrement;

            // Example: 10 layers and a 60 percent share, with 6 layers left, give (10 - 6) * 6.0 =
            // 24, shown as start + 24.
            lvProgressIncrement = (int) ((this.mMphAutoHandlingTotalMphCount - this.mMphAutoHandlingCurrentMphCount)
                * ((double) this.mMphAutoHandlingLastMphCount / this.mMphAutoHandlingTotalMphCount));

            if (0 > lvProgressIncrement)
                lvProgressIncrement = 0;

            int lvProgressValue = this.mMphAutoHandlingLastProgressValue + lvProgressIncrement;

            string lvLayerName = e.DisplayModelMapLayer.FeatureClassName;

            if (!string.IsNullOrEmpty(lvLayerName))
            {
                this.NotifyListener(string.Format(
                        PltResources.Instance.GetString("msg_RenderingLayer"),
                        e.DisplayModelMapLayer.FeatureClassName),
                        lvProgressValue);
            }
            else
            {
                this.NotifyListener(PltResources.Instance.GetString("msg_RenderingUnknownLayer"), lvProgressValue);
            }

            // Counts down once per layer so the next event reports a larger share.
            this.mMphAutoHandlingCurrentMphCount--;
            return;
        }


        private
        void QueryMapHasBeenAdded(object sender, AcMapMappingEventArgs e)
        {
            AcMapMap lvMap = e.Map;

            foreach (ICollection<AcMapMap> lvMaps in mNotifyListeners)
            {
                // Every registered collection gets the new map; DrawDisplayModelMaps registers its
                // list this way.
                lvMaps.Add(lvMap);
            }

            return;
        }


        private
        void NotifyListener(ICollection<AcMapMap> newMapBucketList)
        {
            if (null == newMapBucketList)
                throw new ArgumentNullException("newMapBucketList");

            // Adding the same collection twice is ignored, so a map is never appended twice to it.
            if (mNotifyListeners.Contains(newMapBucketList))
                return;

            mNotifyListeners.Add(newMapBucketList);
            return;
        }


        private
        bool ForgetListener(ICollection<AcMapMap> existingMapBucketList)
        {
            if (null == existingMapBucketList)
                throw new ArgumentNullException("existingMapBucketList");

            return mNotifyListeners.Remove(existingMapBucketList);
        }


        private
        void NotifyListener(string statusMessage, int percentage)
        {
            if (null == mPltProgressBar)
            {
                return;
            }

            // A null or empty message keeps the shown message; a negative percentage keeps the
            // shown value.
            if (!string.IsNullOrEmpty(statusMessage))
            {
                mPltProgressBar.StatusMessage = statusMessage;
            }

            if (0 <= percentage)
            {
                mPltProgressBar.ProgressPercentage = percentage;
            }
        }


        private
        void NotifyListener(string statusMessage)
        {
            // int.MinValue is negative, so only the message changes.
            this.NotifyListener(statusMessage, int.MinValue);
        }


        private
        void NotifyListener(int percentage)
        {
            this.NotifyListener(null, percentage);
        }


        private
        void NotifyListenerIncrement(string statusMessage, int increment)
        {
            if (null == mPltProgressBar)
            {
                return;
            }

            // An increment of zero or less only updates the message.
            if (0 >= increment)
            {
                this.NotifyListener(statusMessage);
            }
            else
            {
                int currentProgress = mPltProgressBar.ProgressPercentage + increment;
                this.NotifyListener(statusMessage, currentProgress);
            }
        }


        private
        void NotifyListenerIncrement(int increment)
        {
            this.NotifyListenerIncrement(null, increment);
        }


        #endregion notification methods

        #region helper methods

        private
        string GetCurrentCoordinateSystemWKT()
        {
            // Returns the cached result once found; an empty string is not cached, so a missing
            // WKT is read again on every call.
            if (null != mCoordinateSystemWKT)
                return mCoordinateSystemWKT;

            TBConnection lvpConnection = mpPlotBase.Connection.Connection;

            Renritor.Graphic.ICsDescription lvpDefaultCoordSys = lvpConnection.DefaultCoordinateSystem;

            string lvCurrentCoordSysWKT = (null == lvpDefaultCoordSys) ? null : lvpDefaultCoordSys.Wkt;

            if (string.IsNullOrEmpty(lvCurrentCoordSysWKT))
                return string.Empty;

            try
            {
                CoordinateSystemFactory lvpFactory = new CoordinateSystemFactory(default(CallerType));

                using (var lvpCoordSys = lvpFactory.CoordinateSystems())
                using (var lvpDmCoordinateSystem = lvpCoordSys.CreateFromWKT(lvCurrentCoordSysWKT))
                {
                    // Caches the name of the system built from the WKT, not the WKT itself, and
                    // other code compares and writes this name.
                    mCoordinateSystemWKT = lvpDmCoordinateSystem.Name;
                }
            }
            catch (Renritor.CoordinateSystem.API.CoordinateSystemException)
            {
                // An unparseable WKT from the connection is reported as an unsupported document
                // WKT.
                throw new DocumentWktUnsupportedException();
            }

            return mCoordinateSystemWKT;
        }


        private
        MeasuringUnit GetPlotLengthUnit()
        {
            // Reads the unit from the connection once; the default enum value means not read yet.
            if (default(MeasuringUnit) != mPlotUnit)
                return mPlotUnit;

            TBConnection lvpConn = mpPlotBase.Connection.Connection;

            mPlotUnit = lvpConn.GetUnit(MeasuringUnitType.Length);

            return mPlotUnit;
        }


        private
        AcMapMapViewport SetViewportProperties(IPlotEntity fromEntity, PltPlotViewport toViewport, AcMapMap fromMap, MeasuringUnit plotUnit)
        {
            string lvFid = null;
            string lvFc = null;
            string[] lvFcSplit;
            string lvFeatName = null;
            MgLayerBase lvItem;
            IEnumerator<MgLayerBase> lvEnum = null;
            MgFeatureService lvFtsrv;
            MgResourceService lvResSrv;
            MgStringCollection lvLayerNames;
            OSGeo.MapGuide.MgResourceIdentifier lvResId;
            ObjectId lvViewportId;
            CoordinateSystemFactory lvCs;
            int lvLengthUnitCode = 0;
            string lvResXmlDef;
            AcMapPrintLayoutService lvpPrintLytService;
            AcMapMapViewport lvDmVp = null;

            using (PltDocumentLocker lvpLock = new PltDocumentLocker(this.PlotDwg.QuadatorDocument, false, false))
            {
                // Each viewport gets its own resource id under the MapViewport library path.
                lvResId = PltApiUtils.UniquefyResourceId("Library://MapViewport", "PrintLayoutElementDefinition");

                lvLayerNames = new MgStringCollection();

                lvEnum = fromMap.GetLayers().GetEnumerator();
                try
                {
                    while (lvEnum.MoveNext())
                    {
                        lvItem = lvEnum.Current;

                        lvFc = lvItem.FeatureClassName;
                        if (string.IsNullOrEmpty(lvFc))
                            continue;

                        // Only feature class names of exactly two parts count; example:
                        // "A:PLT_PLOT_COVER" qualifies, "A:B:C" and ":PLT_PLOT_COVER" do not.
                        lvFcSplit = lvFc.Split(':');
                        if (2 != lvFcSplit.Length)
                            continue;

                        lvFid = lvFcSplit[0];
                        lvFeatName = lvFcSplit[1];

                        if (string.IsNullOrEmpty(lvFid) ||
                            string.IsNullOrEmpty(lvFeatName))
                            continue;

                        // Only visible layers of the PLT_PLOT_COVER feature class are listed,
                        // matched without regard to case.
                        if (lvItem.Visible && lvFeatName.Equals("PLT_PLOT_COVER", StringComparison.InvariantCultureIgnoreCase))
                        {
                            lvLayerNames.Add(lvItem.Name);
                        }
                    }
                }
                finally
                {
                    if (null != lvEnum)
                    {
                        lvEnum.Dispose();
                    }
                }

                lvViewportId = toViewport.ViewportObjectId;

                lvCs = new CoordinateSystemFactory(default(CallerType));

                // The connection's unit must map to a linear length unit code, or rendering stops
                // with UnsupportedLengthUnitException.
                if (false == lvCs.UnitCodeConverter.TryConvertToLinearLengthUnitCode(plotUnit, ref lvLengthUnitCode))
                    throw new UnsupportedLengthUnitException(this.PlotBase, fromEntity, plotUnit);

                lvResXmlDef = AcMapMapViewport.CreateResourceDefinitionXml(lvViewportId, fromMap, lvLayerNames, lvLengthUnitCode);

                // The resource is stored first because CreateMapViewportFromQuadatorViewport reads it
                // by id.
                PltApiUtils.SetResource(lvResId, lvResXmlDef);

                lvpPrintLytService = (AcMapPrintLayoutService)AcMapPrintLayoutService.GetInstance();

                lvResSrv = (MgResourceService) AcMapServiceFactory.GetService(MgServiceType.ResourceService);
                lvFtsrv = (MgFeatureService) AcMapServiceFactory.GetService(MgServiceType.FeatureService);

                // The map viewport is created from the drawing's viewport, the stored resource and
                // the feature service.
                lvDmVp = (AcMapMapViewport)lvpPrintLytService.CreateMapViewportFromQuadatorViewport(lvViewportId, lvResSrv, lvResId, lvFtsrv);
            }

            return lvDmVp;
        }

        #endregion helper methods

        #region on off metods

        private
        void InternalDoneWithRendering()
        {
            // Only clears event subscriptions; overrules and the drawing are left untouched.
            DestroyAutoCadGraphicsGeneration();
        }


        private
        void ClearEvents()
        {
            this.TbVariableInitializing = null;
            this.DisplayModelMapLoaded = null;
            return;
        }


        private
        void DestroyAutoCadGraphicsGeneration()
        {
            ClearEvents();
        }

        #endregion on off metods
        #region raiser

        /// <summary>
        /// Raises the TbVariableInitializing event.
        /// <para>Event indicating that the TB's variables are beeing initialized</para>
        /// </summary>
        protected internal void raise_TbVariableInitializing(object sender, TbVariablePlotEventArgs e)
        {
            // No handler attached means the event is skipped and the arguments are left unchanged.
            if (TbVariableInitializing != null)
            {
                TbVariableInitializing(sender, e);
            }
        }


        /// <summary>
        /// Raises the DisplayModelMapLoaded event.
        /// <para>Event indicating that a display model map has been loaded</para>
        /// </summary>
        protected internal void raise_DisplayModelMapLoaded(object sender, DisplayModelMapLoadedEventArgs e)
        {
            if (DisplayModelMapLoaded != null)
            {
                DisplayModelMapLoaded(sender, e);
            }
        }


        #endregion raiser

        #endregion private methods

        #region Constructors

        /// <summary>
        /// Recommended constructor. Base class for the plot rendering framework.
        /// </summary>
        /// <param name="plotBase"></param>
        /// <param name="quadatorDocument"></param>
        public
        PltPlotRenderer(IPlotBase plotBase, Document quadatorDocument)
        {
            // Replaces every drawing already attached for this plot or this document with a new
            // drawing for the document.
            if (null == plotBase)
                throw new ArgumentNullException("plotBase");

            if (null == quadatorDocument)
                throw new ArgumentNullException("quadatorDocument");

            this.ClearInternalFields();

            this.mpPlotBase = plotBase;

            PltAutoCadConnector lvpConnector = PltAutoCadConnector.GetCurrent(this.mpPlotBase.Connection);

            // Detach existing PlotDwg (in case a PltPlotRendering ctor is called twice within the same session)
            PltPlotDwg lvpPlotDwg = lvpConnector.GetPlotDwg(this.mpPlotBase);
            if (null != lvpPlotDwg)
            {
                // Detached and disposed so two drawings are never attached for the same plot.
                lvpConnector.DetachPlotDwg(lvpPlotDwg);
                lvpPlotDwg.Dispose();
            }

            // Detach existing PlotDwg of the given AutoCad-document
            lvpPlotDwg = lvpConnector.GetPlotDwg(quadatorDocument);
            if (null != lvpPlotDwg)
            {
                lvpConnector.DetachPlotDwg(lvpPlotDwg);
                lvpPlotDwg.Dispose();
            }

            mPlotDwg = new PltPlotDwg(this.mpPlotBase, quadatorDocument);
            lvpConnector.AttachPlotDwg(mPlotDwg);

            // ReuseDrawing lets Render use this drawing instead of opening a new one; setting it
            // through the property also normalizes the flags.
            this.GlobalRenderingSettings |= RenderingModeOptions.ReuseDrawing;
        }


        /// <summary>
        /// Recommended constructor. Base class for the plot rendering framework.
        /// </summary>
        /// <param name="plotBase"></param>
        public
        PltPlotRenderer(IPlotBase plotBase)
        {
            if (null == plotBase)
                throw new ArgumentNullException("plotBase");

            this.ClearInternalFields();

            // No drawing is attached; Render opens a new one through the connector.
            this.mpPlotBase = plotBase;
        }


        /// <summary>
        /// Recommended constructor. Base class for the plot rendering framework.
        /// </summary>
        /// <param name="plotDwg"></param>
        public
        PltPlotRenderer(PltPlotDwg plotDwg)
        {
            if (null == plotDwg)
                throw new ArgumentNullException("plotDwg");

            if (null == plotDwg.PlotBase)
                throw new ArgumentException("The PltPlotDwg's IPlotBase parameter must not be null", "plotDwg");

            this.ClearInternalFields();

            // Render keeps this drawing only if ReuseDrawing is set in GlobalRenderingSettings at
            // that time.
            this.mPlotDwg = plotDwg;
            this.mpPlotBase = plotDwg.PlotBase;
        }

        #endregion Constructors

        #region obsolete members

        [Obsolete("Don't use - will be removed in TB2012", false)]
        public
        bool RenderBlocks
        {
            get
            {
                // Always false; the setter ignores its value.
                return false;
            }
            set
            {
            }
        }


        #endregion obsolete members

        #region IDisposable Member

        protected virtual
        void Dispose(bool disposing)
        {
            if (disposing)
            {
                // Managed cleanup only clears event subscriptions; no finalizer work is done.
                this.InternalDoneWithRendering();
            }
        }


        public
        void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }


        #endregion IDisposable Member
    }
}
