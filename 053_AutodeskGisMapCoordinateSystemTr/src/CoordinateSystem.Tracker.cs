//-----------------------------------------------------------------------------
//----- CoordinateSystem.Tracker.cs : Implementation of CoordinateSystem.Tracker
//-----------------------------------------------------------------------------

using System;
using System.Collections.Generic;

// .NET 
//
using System.Drawing;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;

// MapGuide
//
using OSGeo.MapGuide;

// AutoCAD
//
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.Windows;
using ACAp = Autodesk.AutoCAD.ApplicationServices.Application;

// Autodesk Map
//
using Color = System.Windows.Media.Color;
using Autodesk.Gis.Map.CoordinateSystem;
using Autodesk.Gis.Map.CoordinateSystem.Tracker.Properties;

namespace Autodesk.Gis.Map.CoordinateSystem.Tracker
{
    /// <summary>
    /// Registers an AutoCAD extension that loads the map loader module if it is not yet loaded, and
    /// adds the MAPTRACKCS command, which shows or hides a dockable palette hosting the coordinate
    /// system tracker window. The palette set and its window are created together the first time
    /// PaletteHost or TrackerWindow is read, and the static instances are then reused. On the first
    /// showing, the palette is undocked and given a minimum size based on the rendered tracker
    /// group plus the stack's vertical margins, and then fitted to its content. Later resizes keep
    /// the window at least that large. The window's options are saved when the application begins
    /// to quit.
    /// </summary>
    public enum enumMrgsPrecisionLevel
    {
        /// <summary>
        /// The values count down from 5 for 1 meter, with each step ten times coarser, down to 0
        /// for 100 kilometers; -1 is used only for the 6x8-degree zone.
        /// </summary>
        Precision1Meter = 5,
        Precision10Meters = 4,
        Precision100Meters = 3,
        Precision1Kilometer = 2,
        Precision10Kilometers = 1,
        Precision100Kilometers = 0,        
        Precision6x8Degrees = -1
    };

    public enum TrackerGroupCsType
    {
        None,
        Dictionary,
        Mgrs,
        MgrsAA,
        MgrsAL,
    };

    public static class Utility
    {
        public const string sMGRS = "MGRS";
        public const string sMGRSAA = "MGRS-AA";
        public const string sMGRSAL = "MGRS-AL";
        public const string sAAPostfix = " (AA)";
        public const string sALPostfix = " (AL)";
    };

    public class TrackerPaletteSet : PaletteSet
    {
        private TrackerWindow m_mainTrackerWindow;

        /// <summary>
        /// The fixed GUID gives this palette set the same identity every time it is created.
        /// </summary>
        public TrackerPaletteSet(string sTitle, string sCommandName)
            : base(sTitle, sCommandName, new Guid("667611A0-07CA-45e6-ACC9-72432A49D431"))
        {
        }

        public TrackerWindow TrackerWindow
        {
            get { return m_mainTrackerWindow; }
            set { m_mainTrackerWindow = value; }
        }

        /// <summary>
        /// Focus is kept only while the hosted tracker window has focus, and false is returned
        /// before a window is attached.
        /// </summary>
        public override bool KeepFocus
        {
            get
            {
                if (null == m_mainTrackerWindow)
                    return false;

                return m_mainTrackerWindow.IsFocused;
            }
        }
    }

    public class Commands : Autodesk.AutoCAD.Runtime.IExtensionApplication
    {
        const string m_MainModuleName = "AcMapLoader.arx";

        static TrackerPaletteSet m_ps = null;
        static TrackerWindow m_mainTrackerWindow = null;
        /// <summary>
        /// Stays 0 until the first showing computes it, so until then only the palette size limits
        /// the window height.
        /// </summary>
        int m_minHeight = 0;
        int m_minWidth = 260;
        bool m_bFirstShowing = true;
        /// <summary>
        /// True only when Initialize loaded the module itself, so Terminate unloads only a module
        /// this extension brought in.
        /// </summary>
        bool b_MainAppLoaded = false;
     
        public Commands()
        {
        }


        public void Initialize()
        {
            if (!SystemObjects.DynamicLinker.IsModuleLoaded(m_MainModuleName))
            {
                // After this load the module's presence is checked again, and only on success is
                // it loaded a second time with the last argument false.
                SystemObjects.DynamicLinker.LoadModule(m_MainModuleName, true, true);
                b_MainAppLoaded = SystemObjects.DynamicLinker.IsModuleLoaded(m_MainModuleName);
                if (b_MainAppLoaded)
                {
                    SystemObjects.DynamicLinker.LoadModule(m_MainModuleName, true, false);
                }
            }
        }

        public void Terminate()
        {
            if (b_MainAppLoaded)
            {
                SystemObjects.DynamicLinker.UnloadModule(m_MainModuleName, false);
            }
        }

        internal PaletteSet PaletteHost
        {
            get
            {
                // PaletteHost and TrackerWindow both call _initialize, which builds the palette
                // and the window together, so whichever is read first creates both.
                if (null == m_ps)
                {
                    _initialize();
                }
                return m_ps;
            }
        }

        internal TrackerWindow TrackerWindow
        {
            get
            {
                if (null == m_mainTrackerWindow)
                {
                    _initialize();
                }
                return m_mainTrackerWindow;
            }
        }

        private void _initialize()
        {
            m_ps = new TrackerPaletteSet(Resource.CsTrackerTitle, "_MAPTRACKCS");
            m_ps.Style = PaletteSetStyles.ShowPropertiesMenu |
                         PaletteSetStyles.ShowAutoHideButton |
                         PaletteSetStyles.ShowCloseButton |
                         PaletteSetStyles.Snappable |
                         PaletteSetStyles.NameEditable;

            m_ps.DockEnabled = DockSides.Left | DockSides.Right | DockSides.Top | DockSides.Bottom;
            m_ps.KeepFocus = true;
            m_ps.Visible = false;
            m_ps.SizeChanged += new PaletteSetSizeEventHandler(ps_SizeChanged);
            m_ps.StateChanged += new PaletteSetStateEventHandler(ps_StateChanged);

            m_ps.Help += new PaletteSetHelpEventHandler(OnHelp);

            // The window receives the palette set and is then stored back on it, which lets the
            // palette's KeepFocus read the window's focus state.
            m_mainTrackerWindow = new TrackerWindow(m_ps);
            m_ps.TrackerWindow = m_mainTrackerWindow;
            m_ps.AddVisual(Resource.CsTrackerTitle, m_mainTrackerWindow);
            // Subscribed once, because the static fields make _initialize run only while they are
            // still null.
            ACAp.BeginQuit += new EventHandler(Application_BeginQuit);
        }

        private void Application_BeginQuit(object sender, EventArgs e)
        {
            if (null != m_mainTrackerWindow)
                m_mainTrackerWindow.Options.Save();
        }

        private void OnHelp(object sender, PaletteSetHelpEventArgs e)
        {
            ACAp.InvokeHelp(null, "");
        }

        private void ps_StateChanged(object sender, PaletteSetStateEventArgs e)
        {
        }

        private void ps_SizeChanged(object sender, PaletteSetSizeEventArgs e)
        {
            if (null != m_mainTrackerWindow)
            {
                // Each side is clamped to its minimum; for example, a palette 240 wide gives a
                // window width of max(240, 260) = 260.
                m_mainTrackerWindow.Height = Math.Max(m_ps.PaletteSize.Height, m_minHeight);
                m_mainTrackerWindow.Width = Math.Max(m_ps.PaletteSize.Width, m_minWidth);
            }
        }

        private void showPalette()
        {
            if (null == m_ps)
                return;

            // Each call flips visibility, so the same command both opens and closes the palette; a
            // rolled-up palette is also unrolled.
            m_ps.Visible = !m_ps.Visible;

            if (m_ps.RolledUp)
                m_ps.RolledUp = false;

            // Sizing is done only once, because it needs the tracker group to have been rendered.
            if (m_bFirstShowing)
            {
                if (m_ps.Dock != DockSides.None)
                    m_ps.Dock = DockSides.None;

               double vMargin = m_mainTrackerWindow.stackAllCsTrackers.Margin.Top + m_mainTrackerWindow.stackAllCsTrackers.Margin.Bottom;
                
               // Adding 0.5 before the int cast rounds to the nearest pixel; for example, a render
               // height of 180.3 plus a margin of 10 gives 190.8, which becomes 191.
               m_minHeight = (int)(m_mainTrackerWindow.csTrackerGroup.RenderSize.Height + vMargin + 0 + 0.5);
                 
                m_ps.MinimumSize = new System.Drawing.Size(m_minWidth, m_minHeight);

                m_ps.TrackerWindow.ResizePaletteToContent();
                m_bFirstShowing = false;
            }
        }

        [CommandMethod("MAPTRACKCS")]
        public void MapCsTracker()
        {
            // Reading TrackerWindow here creates the palette and the window if needed, so the null
            // check in showPalette passes.
            TrackerWindow.Focusable = false;
            showPalette();
        }

        public static string GetMapCsTrackerCommandName()
        {
            // Must match the name given in the CommandMethod attribute of MapCsTracker.
            return "MAPTRACKCS";
        }
    }

    
};
