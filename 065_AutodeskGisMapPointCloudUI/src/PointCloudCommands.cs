/*
 * Registers the AutoCAD Map commands for two palette tools, a point cloud manager and a surface
 * manager, plus the style and filter dialogs. Each palette set and its control are created lazily
 * on first use. They are stored in static fields that every instance of this class shares.
 * Launching a palette registers this object as the Map quit callback. On quit, any control still
 * processing asks the user whether to stop it. The class also loads AcMapLoader.arx on Initialize
 * and, when the load happened there, unloads it on Terminate. Docking is limited to top and
 * bottom, and any palette moved to the left side is moved back to the bottom.
 */
using System;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.Windows;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using System.Windows.Controls;
using System.Drawing;
using Autodesk.AutoCAD.Utilities.PointCloud;
using acMgd=Autodesk.AutoCAD.ApplicationServices;


namespace Autodesk.Gis.Map.PointCloud.UI
{
    class PointCloudCommands : IBeginQuitCallBack, IExtensionApplication
    {
        #region IBeginQuitCallBack 成员
        /// <summary>
        /// Asks the point cloud manager first. The surface manager is asked only if the first
        /// answer allows quitting. Quitting proceeds only when both allow it, and a control that
        /// was never created counts as allowing it.
        /// </summary>
        bool IBeginQuitCallBack.ShouldQuitMap()
        {
            bool retValPCM = ShouldQuitMapDialog(_pcm, Autodesk.Gis.Map.PointCloud.UI.Properties.Resources.QuitMapDialogMainInstructionPCM);
            bool retValGSP = true;
            if (retValPCM)
            {
                retValGSP = ShouldQuitMapDialog(_gsp, Autodesk.Gis.Map.PointCloud.UI.Properties.Resources.QuitMapDialogMainInstructionGSP);
            }
            if (retValPCM)
            {
                return retValGSP;
            }
            else
            {
                return false;
            }
        }
        #endregion

        private const string m_MainModuleName = "AcMapLoader.arx";
        /// <summary>
        /// Set only when Initialize found the module not yet loaded. Terminate unloads the module
        /// only in that case.
        /// </summary>
        private bool b_MainAppLoaded = false;

        #region IExtensionApplication 成员
        /// <summary>
        /// Initializes this instance.
        /// </summary>
        public void Initialize()
        {
            // When the module is already loaded, nothing is done and b_MainAppLoaded stays false.
            if (!SystemObjects.DynamicLinker.IsModuleLoaded(m_MainModuleName))
            {
                // Now load the module for real
                SystemObjects.DynamicLinker.LoadModule(m_MainModuleName, true, true);

                // Make sure the Main application module is loaded...
                // this will automatically read in the MAP and DBX subsystem registry settings/data tables.
                //
                // This was done for the following scenarios:
                // 1) MAP is installed and running and your add-in is loaded manually later via ARX or NetLoad 
                //    (when it's too late for the main application module to be already loaded)
                // 2) MAP is installed but missing from the NETLOAD Files pulldown
                // 3) Your application is running without MAP installed... this code has no effect when MAP is not installed
                //
                // This code relies on the fact that AcMapLoader.arx checks to make sure it's only loaded once.

                b_MainAppLoaded = SystemObjects.DynamicLinker.IsModuleLoaded(m_MainModuleName);

                // The Main module has now been loaded in either by our load above 
                // or the .Net application loader
                if (b_MainAppLoaded)
                {
                    // ... so we can safely load it again due to it's load once logic
                    SystemObjects.DynamicLinker.LoadModule(m_MainModuleName, true, false);
                }
            }
        }

        /// <summary>
        /// Terminates this instance.
        /// </summary>
        public void Terminate()
        {
            //If AcMapLoader.arx was loaded by our .Net assembly then we need to unload it
            if (b_MainAppLoaded)
            {
                // Unload our AcMapLoader.arx from the cache if it is already loaded...
                DynamicLinkerUnload();
            }
        }
        #endregion

        private void DynamicLinkerUnload()
        {
            SystemObjects.DynamicLinker.UnloadModule(m_MainModuleName, false);
        }

        /// <summary>
        /// A null control, or one that is not processing, never blocks quitting. A busy control
        /// shows the prompt, and if the user agrees its processing is cancelled before returning
        /// true.
        /// </summary>
        private bool ShouldQuitMapDialog(PCGenericControl control, string sMainInstruction)
        {
            if (null == control)
            {
                return true;
            }
            if (control.IsOnProcessing)
            {
                if (control.ShouldQuitMapDialog(sMainInstruction))
                {
                    control.CancelProcessing();
                    return true;
                }
                return false;
            }
            return true;
        }

        /// <summary>
        /// Used as both the initial floating size on first run and the minimum size of each palette
        /// set.
        /// </summary>
        private int defaultWidth = 655;
        private int defaultHeight = 327;
        string PCMTitle = Autodesk.Gis.Map.PointCloud.UI.Properties.Resources.PointCloudTitle;
        string GSPTitle = Autodesk.Gis.Map.PointCloud.UI.Properties.Resources.SurfaceManagerTitle;

        /// <summary>
        /// Evaluating PalettePC first creates _pcm on first use, and C# evaluates arguments left to
        /// right, so _pcm is non-null by the time it is passed.
        /// </summary>
        [CommandMethod("MapPointCloudManager")]
        public void MapPointCloudManager()
        {
            LaunchPalette(PalettePC, _pcm);
        }
        
        [CommandMethod("MapSurfaceManager")]
        public void MapSurfaceManager()
        {
            LaunchPalette(PaletteGS, _gsp);
        }

        /// <summary>
        /// Not registered as a command. It is reached through MapRibbonPointCloudCommand. The style
        /// window opens only when the Display Manager's current node type, read from MAPDMNODETYPE,
        /// is a point cloud or point cloud group. The comparison ignores case.
        /// </summary>
        public void MapPointCloudStyle()
        {
            string strs = Application.GetSystemVariable("MAPDMNODETYPE").ToString();
            if (strs.ToLower().Equals("pointcloud") || strs.ToLower().Equals("pointcloudgroup"))
            {
                PointCloudStyle style = new PointCloudStyle();
                acMgd.Application.ShowModalWindow(style);
            }
            else
            {
                Editor aE = acMgd.Application.DocumentManager.MdiActiveDocument.Editor;
                aE.WriteMessage(Autodesk.Gis.Map.PointCloud.UI.Properties.Resources.CannotActiveStyleUI);
            }
        }

        /// <summary>
        /// Reads a command name from the command line and dispatches it. Names are trimmed and
        /// lowercased, so "  MapPointCloudStyle " matches. Unknown names and a cancelled or empty
        /// prompt do nothing.
        /// </summary>
        [CommandMethod("MapRibbonPointCloudCommand")]
        public void MapRibbonPointCloudCommand()
        {
            Editor aE = acMgd.Application.DocumentManager.MdiActiveDocument.Editor;
            PromptResult pr = aE.GetString("");
            if (PromptStatus.OK == pr.Status && !string.IsNullOrEmpty(pr.StringResult))
            {
                string commandLower = pr.StringResult.Trim().ToLowerInvariant();
                switch (commandLower)
                {
                    case "mappointcloudstyle":
                        MapPointCloudStyle();
                        break;
                    case "mappointcloudfilter":
                        MapPointCloudFilter();
                        break;
                    case "mapsurfacemanager":
                    case "mappointcloudmanager":
                        // Both manager commands first require a point cloud layer's index file to
                        // be picked. If that fails, nothing is sent.
                        if (!MapPCUtil.SetSelectedPCLayerIndexFileName())
                        {
                            return;
                        }
                        // Queues the command under its underscore-prefixed name, for example
                        // "_mappointcloudmanager\n". This runs the registered manager command
                        // after this one ends.
                        acMgd.Application.DocumentManager.MdiActiveDocument.SendStringToExecute("_" + commandLower + "\n", false, true, false);

                        // Records the ribbon invocation with the lowercased command name.
                        PCWayPoint.SetWayPoint("MAP.Ribbon_Command_Invoked", "MAP.Command", "MAP.CommandID", commandLower);
                        break;
                    default:
                        break;
                }
            }
        }

        /// <summary>
        /// Same dialog as MapPointCloudFilter, but tagged as a ribbon invocation instead of a
        /// Display Manager one.
        /// </summary>
        [CommandMethod("MapRibbonPointCloudFilter")]
        public void MapRibbonPointCloudFilter()
        {
            MapPointCloudFilterDialog("MAP.Ribbon_Command_Invoked", "MAP.PointCloudManager");   
        }

        [CommandMethod("MapAddPointCloud")]
        public void MapAddPointCloud()
        {
            // Hands the work to the Display Manager command that adds a point cloud element.
            Application.DocumentManager.MdiActiveDocument.SendStringToExecute("_DMCommand ID_CMD_DM_NEWELEMENT_ADDPOINTCLOUD\n", true, false, false);

        }

        public void MapPointCloudFilter()
        {
            MapPointCloudFilterDialog("MAP.DisplayManager_Command_Invoked", "MAP.PointCloudManager");        
        }


        /// <summary>
        /// The two strings are passed straight to the filter window. The node type check matches
        /// MapPointCloudStyle.
        /// </summary>
        private void MapPointCloudFilterDialog(string cip_waypointName, string cip_stateName)
        {
            string nodetype = Application.GetSystemVariable("MAPDMNODETYPE").ToString();
            if (nodetype.ToLower().Equals("pointcloud") || nodetype.ToLower().Equals("pointcloudgroup"))
            {
                PointCloudFilter filter = new PointCloudFilter(cip_waypointName, cip_stateName);
                acMgd.Application.ShowModalWindow(filter);
            }
            else
            {
                Editor aE = acMgd.Application.DocumentManager.MdiActiveDocument.Editor;
                aE.WriteMessage(Autodesk.Gis.Map.PointCloud.UI.Properties.Resources.CannotActiveFilter);
            }
        }

        #region Power Point Cloud Manager
        /// <summary>
        /// Static so the palette set and its control survive across command invocations and
        /// instances. The quit callback and size handler read them.
        /// </summary>
        internal static PaletteSet _psPC = null;
        private static PointCloudManager _pcm = null;
        internal PaletteSet PalettePC
        {
            get
            {
                // The palette set, its control and its layout are created together, only on first
                // access.
                if (null == _psPC)
                {
                    _psPC = new PaletteSet(PCMTitle, 
                                          "_MapPointCloudManager", 
                                          new Guid("E98CBA43-FBC7-4898-8B21-587BE191B67C"));
                    _pcm = new PointCloudManager(_psPC);
                    Initialize(_psPC, _pcm, PCMTitle);
                }
                return _psPC;
            }
        }
        /// <summary>
        /// Shared setup for both palette sets. The set is shown here, before LaunchPalette shows it
        /// again.
        /// </summary>
        private void Initialize(PaletteSet ps, UserControl control, string title)
        {
            #region Style Palette Back
            ps.Style = PaletteSetStyles.ShowAutoHideButton |
                        PaletteSetStyles.ShowCloseButton |
                       PaletteSetStyles.ShowPropertiesMenu | 
                       PaletteSetStyles.ShowTabForSingle |
                       PaletteSetStyles.Snappable;


            // Left and right docking are not offered. CorrectDockBehavior restores this
            // restriction if the set ends up docked left.
            ps.DockEnabled = DockSides.Top | DockSides.Bottom;
            
            ps.KeepFocus = false;
            ps.AddVisual(title, control);

            Size size = new Size(defaultWidth, defaultHeight);
            ps.MinimumSize = size;
            ps.SizeChanged += new PaletteSetSizeEventHandler(ps_SizeChanged);
            ps.StateChanged += new PaletteSetStateEventHandler(ps_StateChanged);
            ps.Visible = true;
            // Only on a palette's first run is it undocked and given the default size. Later runs
            // keep whatever layout the palette set restores.
            if (Utility.IsPaletteFirstRun(ps.Name))
            {
                Utility.SetPaletteNotFirstRun(ps.Name);
                ps.Dock = DockSides.None;
                ps.Size = size;
            }

            ps.MinimumSize = size;
            #endregion
    
        }

        /// <summary>
        /// One handler serves both palette sets. It resizes whichever control belongs to the
        /// sender, as long as that control exists.
        /// </summary>
        private void ps_SizeChanged(object sender, PaletteSetSizeEventArgs e)
        {
            if (_psPC == (sender as PaletteSet) && null != _pcm)
            {
                _pcm.Resize(_psPC);
            }
            else if (_psGS == (sender as PaletteSet) && null != _gsp)
            {
                _gsp.Resize(_psGS);
            }

        }
        #endregion

        #region Power Surface Manager
        internal static PaletteSet _psGS = null;
        private static GridSurfaceProcessor _gsp = null;
        /// <summary>
        /// Lazy creation mirrors PalettePC, with its own GUID and command name.
        /// </summary>
        internal PaletteSet PaletteGS
        {
            get
            {
                if (null == _psGS)
                {
                    _psGS = new PaletteSet(GSPTitle, 
                                          "_MapSurfaceManager", 
                                          new Guid("87B198DF-8F36-495d-9E6D-74859C755164"));
                    _gsp = new GridSurfaceProcessor(_psGS);
                    Initialize(_psGS, _gsp, GSPTitle);
                }
                return _psGS;
            }
        }
        #endregion

        #region Common
        /// <summary>
        /// Registering the quit callback on each launch makes this instance the one Map asks before
        /// quitting.
        /// </summary>
        private void LaunchPalette(PaletteSet palette, PCGenericControl control)
        {
            MapBeginQuit.SetBeginQuitCallBack((IBeginQuitCallBack)this);
            palette.KeepFocus = false;
            palette.Visible = true;
            // The control loads the index file from the Display Manager every time it is launched,
            // not only on creation.
            control.AddIndexFileFromDM();
            
            if (palette.RolledUp)
            {
                palette.RolledUp = false;
            }  
            CorrectDockBehavior(palette);
        }

        /// <summary>
        /// Runs on every state change of either palette set, so a left-docked state is corrected as
        /// soon as it occurs.
        /// </summary>
        private void ps_StateChanged(object sender, PaletteSetStateEventArgs e)
        {
            CorrectDockBehavior(sender as PaletteSet);
        }


        private static void CorrectDockBehavior(PaletteSet palette)
        {
            if (null == palette)
            {
                return;
            }

            // Docking on the left, or having left as the only enabled side, forces the set to the
            // bottom and limits docking again to top and bottom.
            if ((DockSides.Left == palette.Dock) || (DockSides.Left == palette.DockEnabled))
            {
                palette.Dock = DockSides.Bottom;
                palette.DockEnabled = DockSides.Top | DockSides.Bottom;
            }
        }
        #endregion
    }
}
