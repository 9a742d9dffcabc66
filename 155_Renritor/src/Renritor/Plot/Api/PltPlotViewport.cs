/*
 * Wraps one paper-space viewport of a plot layout and reads or changes its model-space view
 * bounds, its lock state and which layers it freezes. Most members follow the same path: lock the
 * document, start or reuse a transaction, open the layout through a new PltPlotLayout, find the
 * viewport, act on it, then commit. When no plot map is held, the viewport is the layout's main
 * viewport; otherwise it is the one that matches the map. The plot, optional map, document, layout
 * and viewport id are set once by CommonConstruction, and after that only DmMap changes.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.Serialization.Formatters;
using System.Runtime.InteropServices;

using Renritor.Graphic;
using Renritor.Plot.Data;
using Renritor.Tools;

using Autodesk.AutoCAD;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.Runtime;

using Autodesk.Gis.Map.Platform;

namespace Renritor.Plot.Api
{
    public partial class PltPlotViewport
    {
        // Hold a reference to the source IPlotBase object as well as the IPlotMap object we were created from (null if none specified)
        private IPlotBase m_dbPlot = null;
        private IPlotMap m_plotMap = null;
        private Document m_document = null;
        private Layout m_paperspaceLayout = null;
        /// <summary>
        /// Cleared on construction and otherwise only read and written through DmMap; nothing in
        /// this file fills it.
        /// </summary>
        private AcMapMap m_dmMap = null;
        /// <summary>
        /// Exposed through ViewportObjectId only. Viewport lookups below go through the layout and
        /// plot map, not through this id.
        /// </summary>
        private ObjectId m_viewportObjectId = ObjectId.Null;

        /// <summary>
        /// Shared by both constructors. dbPlot, document and a non-null viewport id are required,
        /// while plotMap and paperspaceLayout may be null. A null plotMap is what later selects the
        /// main-viewport lookup.
        /// </summary>
        private void CommonConstruction(IPlotBase dbPlot, IPlotMap plotMap, Document document,
                                        Layout paperspaceLayout, ObjectId viewportObjectId)
        {
            if (null == dbPlot)
            {
                throw new ArgumentNullException("dbPlot");
            }
            if (null == document)
            {
                throw new ArgumentNullException("document");
            }
            if (viewportObjectId.IsNull)
            {
                throw new ArgumentException("The viewport ObjectId must not be null", "viewportObjectId");
            }

            m_dbPlot = dbPlot;
            m_plotMap = plotMap;
            m_document = document;
            m_paperspaceLayout = paperspaceLayout;
            m_viewportObjectId = viewportObjectId;
            m_dmMap = null;
        }

        // Use this internal method to find the exact paperspace viewport object
        private Viewport OpenPaperspaceViewport(Layout paperspaceLayout, [MarshalAs(UnmanagedType.U1)] bool throwOnNull)
        {
            Viewport retVal = null;
            PltPlotLayout plotLayout = null;

            // Without a plot map, use the layout's main viewport; otherwise find the viewport matching the plot map
            retVal = null;
            plotLayout = new PltPlotLayout(m_dbPlot, m_document, m_paperspaceLayout);
            // The layout passed in is searched, but the PltPlotLayout helper is built from the
            // stored m_paperspaceLayout. Callers pass the layout they have just opened in their
            // current transaction.
            retVal = ((null == m_plotMap) ? (plotLayout.FindMainViewport(paperspaceLayout)) :
                                            (plotLayout.FindViewportForMap(m_plotMap, paperspaceLayout)));
            // With throwOnNull false, a missing viewport comes back as null. ViewportExists relies
            // on this to report false instead of throwing.
            if ((null == retVal) && throwOnNull)
            {
                throw new PlotViewportNotFoundException();
            }

            return retVal;            
        }

        /// <summary>
        /// Constructor for a viewport tied to the plot itself, with no map, so lookups use the
        /// layout's main viewport.
        /// </summary>
        internal PltPlotViewport(IPlotBase dbPlot, Document document,
                                 Layout paperspaceLayout, ObjectId viewportObjectId)
        {
            CommonConstruction(dbPlot, null, document, paperspaceLayout, viewportObjectId);            
        }
        internal PltPlotViewport(IPlotMap plotMap, Document document,
                                 Layout paperspaceLayout, ObjectId viewportObjectId)
        {
            // Checked here because plotMap.Parent is read before CommonConstruction can validate
            // anything.
            if (null == plotMap)
            {
                throw new ArgumentNullException("plotMap");
            }

            // The owning plot is taken from the map's Parent, so the map and plot stay consistent.
            CommonConstruction(plotMap.Parent, plotMap, document, paperspaceLayout, viewportObjectId);
        }

        internal AcMapMap DmMap
        {
            get { return m_dmMap; }
            set { m_dmMap = value; }
        }

        // ---------------------
        //  Returns the model space extents of the viewport as a Polygon
        internal Polygon ModelSpaceViewExtents
        {
            get
            {
                Autodesk.AutoCAD.DatabaseServices.TransactionManager TM = null;
                PltDocumentLocker lockWatcher = null;
                Viewport viewport = null;
                Polygon retVal = null;

                using (lockWatcher = new PltDocumentLocker(m_document, false))
                {
                    TM = m_document.TransactionManager;
                    using (ClrMarshalling.TransactionHolder transWatcher = new ClrMarshalling.TransactionHolder())
                    {
                        // Reuses a caller's open transaction when there is one. Only a transaction
                        // started here is committed by this holder, which is checked again below.
                        if (null == TM.TopTransaction)
                        {
                            transWatcher.reset(TM.StartTransaction());
                        }
                        PltPlotLayout plotLayout = new PltPlotLayout(m_dbPlot, m_document, m_paperspaceLayout);
                        // The layout is opened read-only because the viewport is only read. A
                        // missing viewport throws PlotViewportNotFoundException.
                        Layout paperspaceLayoutOpened = plotLayout.OpenLayoutChecked(OpenMode.ForRead, true);

                        viewport = OpenPaperspaceViewport(paperspaceLayoutOpened, true);

                        // Using the viewport extent and the view center, produce the view bounds
                        double vpRatio = viewport.Width / viewport.Height;
                        Point2d vpCenter = viewport.ViewCenter;
                        double halfHeight = viewport.ViewHeight;
                        // Example: a viewport 200 wide and 100 high gives vpRatio 2. With
                        // ViewHeight 50, halfWidth is 100. Despite their names, halfHeight and
                        // halfWidth are the full view height and width.
                        double halfWidth = halfHeight * vpRatio;
                        double twist = viewport.TwistAngle;

                        // Centre (10,20) minus (100/2, 50/2) gives a corner at (-40,-5). That is
                        // the centre offset by half the width and half the height in the negative
                        // direction on both axes.
                        Vector2d halfDimensions = new Vector2d(-halfWidth / 2, -halfHeight / 2);
                        Point2d UpperLeftCorner = vpCenter + halfDimensions;

                        // If we have a rotate twist angle, then we must rotate back to the export
                        //      coordinates...
                        if (twist != 0.0)
                        {
                            // For a twisted view, the corner is turned by the negative twist about
                            // the world origin before the polygon is built from it.
                            UpperLeftCorner = UpperLeftCorner.RotateBy(-twist, Point2d.Origin);
                        }

                        Point UlPoint = new Point(UpperLeftCorner.X, UpperLeftCorner.Y);
                        // The polygon is built from the corner using the full view width and
                        // height computed above.
                        Polygon boundsPoly = GeomUtils.BuildPolygon(UlPoint, halfWidth, halfHeight);

                        if (twist != 0.0)
                        {
                            // The whole polygon is then turned by the negative twist about that
                            // corner, so its edges follow the twisted view.
                            boundsPoly = GeomUtils.Rotate(UlPoint, boundsPoly, -twist);
                        }

                        // Commits only when this getter started the transaction; a reused outer
                        // transaction is left for its owner.
                        if (null != transWatcher.GetTransaction())
                        {
                            transWatcher.op_MemberSelection().Commit();
                        }

                        retVal = boundsPoly;
                    }
                }

                return retVal;
            }
        }

        // ------
        //  Public API for plot viewport

        public ObjectId ViewportObjectId
        {
            get { return m_viewportObjectId; }
        }

        /// <summary>
        /// Reports false instead of throwing when the layout or viewport cannot be found. The U1
        /// marshalling passes the bool as a single byte.
        /// </summary>
        public bool ViewportExists
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                bool retVal, vportExists;
                PltDocumentLocker lockWatcher = null;
                retVal = false;

                using (lockWatcher = new PltDocumentLocker(m_document))
                {                    
                    // Always starts its own transaction here, unlike the extents property, which
                    // reuses an open one.
                    using (ClrMarshalling.TransactionHolder transWatcher = new ClrMarshalling.TransactionHolder(m_document.TransactionManager.StartTransaction()))
                    {
                        Viewport viewport = null;
                        {
                            PltPlotLayout plotLayout = new PltPlotLayout(m_dbPlot, m_document, m_paperspaceLayout);
                            Layout paperspaceLayout = plotLayout.OpenLayoutChecked(OpenMode.ForRead, false);
                            // OpenLayoutChecked with false can yield null, and in that case the
                            // viewport lookup is skipped.
                            if (null != paperspaceLayout)
                            {
                                viewport = OpenPaperspaceViewport(paperspaceLayout, false);
                            }
                        }
                        transWatcher.op_MemberSelection().Commit();
                        vportExists = (null != viewport);
                    }
                }

                retVal = vportExists;
                return retVal;
            }
        }

        /// <summary>
        /// True unless this viewport freezes the layer that holds the map entities. The layout and
        /// viewport must exist, or the lookup throws.
        /// </summary>
        public bool GisLayersVisible
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                bool retVal, frozen;
                retVal = false;
                PltDocumentLocker lockWatcher = null;

                using (lockWatcher = new PltDocumentLocker(m_document, false, false))
                {                    
                    using (ClrMarshalling.TransactionHolder transWatcher = new ClrMarshalling.TransactionHolder(m_document.TransactionManager.StartTransaction()))
                    {
                        LayerTableRecord mainLayer = null;
                        mainLayer = PltApiUtils.GetMapEntitiesLayerForDocument(m_document);

                        // A document with no map-entities layer has nothing that can be frozen, so
                        // the GIS layers are reported as visible.
                        if (null == mainLayer)
                        {
                            frozen = false;
                        }
                        else
                        {
                            PltPlotLayout plotLayout = new PltPlotLayout(m_dbPlot, m_document, m_paperspaceLayout);
                            Layout paperspaceLayout = plotLayout.OpenLayoutChecked(OpenMode.ForRead, true);

                            Viewport viewport = OpenPaperspaceViewport(paperspaceLayout, true);

                            ObjectIdCollection vpWatcher = viewport.GetFrozenLayers();
                            // A null frozen-layer collection counts as not frozen.
                            frozen = ((null != vpWatcher) && (vpWatcher.Contains(mainLayer.ObjectId)));
                        }

                        transWatcher.op_MemberSelection().Commit();
                        retVal = !frozen;
                    }
                }

                return retVal;
            }
        }

        /// <summary>
        /// Reads or sets the lock flag of the same viewport that OpenPaperspaceViewport would find.
        /// </summary>
        public bool Locked
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                PltDocumentLocker lockWatcher = null;
                bool retVal;
                
                using (lockWatcher = new PltDocumentLocker(m_document))                
                {
                    using (ClrMarshalling.TransactionHolder transWatcher = new ClrMarshalling.TransactionHolder(m_document.TransactionManager.StartTransaction()))
                    {
                        Viewport viewport = null;

                        PltPlotLayout plotLayout = new PltPlotLayout(m_dbPlot, m_document, m_paperspaceLayout);
                        // This is the same main-or-map lookup as OpenPaperspaceViewport, done
                        // inline. A missing layout throws PlotLayoutNotFoundException, and a
                        // missing viewport throws PlotViewportNotFoundException.
                        Layout paperspaceLayout = plotLayout.OpenLayoutOrNull(OpenMode.ForRead);
                        if (null == paperspaceLayout)
                        {
                            throw new PlotLayoutNotFoundException();
                        }

                        viewport = ((null == m_plotMap) ?
                                      plotLayout.FindMainViewport(paperspaceLayout) :
                                      plotLayout.FindViewportForMap(m_plotMap, paperspaceLayout));
                        if (null == viewport)
                        {
                            throw new PlotViewportNotFoundException();
                        }

                        retVal = viewport.Locked;
                        transWatcher.op_MemberSelection().Commit();
                    }
                }

                return retVal;
            }
            [param: MarshalAs(UnmanagedType.U1)]
            set
            {
                PltDocumentLocker lockWatcher = null;
                // ModelSpaceActive is set to false before the document lock is taken and the
                // viewport is changed.
                ModelSpaceActive = false;
                using (lockWatcher = new PltDocumentLocker(m_document))
                {
                    using (ClrMarshalling.TransactionHolder transWatcher = new ClrMarshalling.TransactionHolder(m_document.TransactionManager.StartTransaction()))
                    {
                        Database database;

                        PltPlotLayout plotLayout = new PltPlotLayout(m_dbPlot, m_document, m_paperspaceLayout);
                        Layout paperspaceLayout = plotLayout.OpenLayoutOrNull(OpenMode.ForRead);
                        if (null == paperspaceLayout)
                        {
                            throw new PlotLayoutNotFoundException();
                        }

                        Viewport viewport = OpenPaperspaceViewport(paperspaceLayout, true);

                        // Undo recording is switched off only if it was on, so changing the lock
                        // flag adds no undo step. The finally block restores it even when the
                        // change throws.
                        bool undoRecording = false;
                        database = m_document.Database;
                        try
                        {
                            undoRecording = database.UndoRecording;
                            if (undoRecording)
                            {
                                database.DisableUndoRecording(true);
                            }
                            // The viewport was opened for read, so it is upgraded to write before
                            // Locked is assigned.
                            viewport.UpgradeOpen();

                            viewport.Locked = value;
                        }
                        finally
                        {
                            if (undoRecording)
                            {
                                database.DisableUndoRecording(false);
                            }
                        }

                        transWatcher.op_MemberSelection().Commit();
                    }
                }
            }
        }

        /// <summary>
        /// Freezes the document's AutoCAD layers in this viewport, except those in excludeList.
        /// Excluded layers are thawed only when forceExcludedThawed is true, and are otherwise left
        /// as they are.
        /// </summary>
        public void FreezeAutoCadLayers([MarshalAs(UnmanagedType.U1)] bool freezeGisLayer, ObjectIdCollection excludeList,
                                        [MarshalAs(UnmanagedType.U1)] bool forceExcludedThawed)
        {
            PltDocumentLocker lockWatcher = null;

            using (lockWatcher = new PltDocumentLocker(m_document, false))
            {
                using (ClrMarshalling.TransactionHolder transWatcher = new ClrMarshalling.TransactionHolder())
                {
                    Autodesk.AutoCAD.DatabaseServices.TransactionManager TM = m_document.TransactionManager;
                    if (null == TM.TopTransaction)
                    {
                        transWatcher.reset(TM.StartTransaction());
                    }

                    // freezeGisLayer is passed through to the layer query and so shapes which
                    // layer ids come back to be frozen.
                    IDictionary<string, ObjectId> autoCadNameIds      = PltApiUtils.GetLayerIdsFromDocument(m_document, freezeGisLayer, true, false);
                    // A null or empty exclude list means every returned layer is frozen.
                    bool excludeSpecified = ((null != excludeList) && (excludeList.Count > 0));

                    PltPlotLayout plotLayout = new PltPlotLayout(m_dbPlot, m_document, m_paperspaceLayout);
                    Layout paperspaceLayout = plotLayout.OpenLayout(OpenMode.ForRead, true);
                    Viewport viewport = OpenPaperspaceViewport(paperspaceLayout, true);
                    viewport.UpgradeOpen();

                    ObjectIdCollection thawPending = new ObjectIdCollection();
                    ObjectIdCollection freezePending = new ObjectIdCollection();
                    foreach(ObjectId layerId in autoCadNameIds.Values)
                    {
                        // Example: with layers A, B and C, and B excluded, forcing thaws B and
                        // freezes A and C. Without forcing, B is left untouched and only A and C
                        // are frozen.
                        if (excludeSpecified && excludeList.Contains(layerId))
                        {
                            if (forceExcludedThawed)
                            {
                                thawPending.Add(layerId);
                            }
                        }
                        else
                        {
                            freezePending.Add(layerId);
                        }
                    }

                    // Thawing runs before freezing, and each call is skipped when its collection
                    // is empty.
                    if (0 != thawPending.Count)
                    {
                        viewport.ThawLayersInViewport(thawPending.GetEnumerator());
                    }

                    if (0 != freezePending.Count)
                    {
                        viewport.FreezeLayersInViewport(freezePending.GetEnumerator());
                    }

                    // As in the extents property, only a transaction started here is committed.
                    if (null != transWatcher.GetTransaction())
                    {
                        transWatcher.op_MemberSelection().Commit();
                    }
                }
            }
        }

        /// <summary>
        /// Empty body: a call changes nothing.
        /// </summary>
        [Obsolete("Will be removed in TB2011 - always use the PltPlotRenderer class to re-render an AutoCAD paper space layout", false)]
        public void Reset()
        {
        }
        /// <summary>
        /// Empty body: the margin offsets are ignored and a call changes nothing.
        /// </summary>
        [Obsolete("Will be removed in TB2011 - always use the PltPlotRenderer class to re-render an AutoCAD paper space layout", false)]
        public void Reset(double? plotMarginOffsetX, double? plotMarginOffsetY)
        {
        }
    }
}
