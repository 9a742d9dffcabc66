using System;
using System.Windows.Forms;

using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.Interop;
using Autodesk.AutoCAD.PlottingServices;
using Autodesk.AutoCAD.Windows;

using WinForms = System.Windows.Forms;

namespace Autodesk.AutoCAD.Customization {
    #region Public Enums
    /// A node must define these values - used to figure out what menus
    //              This node can contain     This node can be placed in
    public enum NodeTypes {
        /// <summary>
        /// The first column of comments lists what this node may contain, and the text after the
        /// dash lists where it may be placed.
        /// </summary>
        Workspaces							 , // Workspace, PartialCUIFiles  
        Workspace							 , // ToolBar, Menu, ShortCutMenus, MouseButtons, KeyboardShortCuts, Flyout (ELements)
        //Dockable Windows
        ToolBars							 , // ToolBar
        ToolBar								 , // ToolBarItem
        ToolBarItem							 , // NONE - ToolBar
        ToolBarItemSeparator				 , // NONE - ToolBar
        ToolBarControlItem					 , // NONE - ToolBar
        Flyout								 , // ToolBarItem
        //Screen Menu
        Menus								 , // Menu
        Menu								 , // MenuItem, SubMenu
        MenuItem							 , // NONE - Menu
        MenuItemSeparator					 , // NONE - Menu
        SubMenu								 , // MenuItem, SubMenu
        //Partial CUI files
        PartialCUIFiles						 , // PartialCUIFile
        PartialCUIFile						 , // NONE - PartialCUIFiles
        UnresolvedCUIFile					 , // NONE - PartialCUIFiles
        //Shortcut menus
        ShortcutMenus						 , // ShortcutMenu
        ShortcutMenu						 , // NONE - DefaultMenuGroup, PickFirstShortcutMenu
        //Mouse Buttons
        MouseButtons						 , // MouseClick
        MouseClick							 , // MouseButton
        MouseButton                          , // NONE - MouseButtons
        //Keyboard shortcuts
        KeyboardShortCuts					 , // ShortcutKeys
        ShortcutKeys 				    	 , // ShortcutKey
        ShortcutKey 						 , // NONE - KeyboardShortCuts
        TemporaryOverrides                   , // TempOverride
        TemporaryOverride                    , // NONE - TemporaryOverrides
        //Loaded Lisp
        LispFiles							 , // LispFile
        LispFile							 , // NONE - LispFiles
        Legacy                               , // Legacy - NONE
        //tablet menu
        TabletMenus                          , // Tablet Menu
        TabletMenu                           , // NONE - Tablet Menus
        TabletMenuRow                        , // Tablet Menu Row - Tablet Menu
        TabletMenuColumn                     , // Tablet Menu Column - Tablet Menu
        TabletButtons                        , // Tablet Click  - Workspace
        TabletClick                          , // Tablet Button - Tablet Buttons
        TabletButton                         , // NONE - Tablet Click
        ScreenMenus                          , // ScreenMenu
        ScreenMenu                           , // ScreenMenuLine - Screen Menus
        ScreenMenuLine                       , // NONE 
        ImageMenus                           , // Image Menu
        ImageMenu                            , // Image Slide - Image Menus
        ImageSlide                           , // NONE 
        DoubleClickActions                   , // DoubleClickActions - NONE
        DoubleClickAction                    , // DoubleClickCmd 
        DoubleClickCmd                       , // NONE 
        //ribbon panel
        Panels                               ,
        Panel                                ,
        PanelRow                             ,
        PanelFlyout                          ,
        PanelSeparator                       ,
        PanelControlItem                     ,
        PanelItem                            ,
        PanelItemSeparator                   ,
        QuickProperty                        ,
        RolloverTooltip                      ,
        Ribbon                               ,
        RibbonPanels                         ,
        RibbonPanelSource                    ,
        RibbonPanel                          ,
        RibbonTabSet                         ,
        RibbonRow                            ,
        RibbonRowPanel                       ,
        RibbonFoldPanel                      ,
        RibbonTab                            ,
        RibbonItem                           ,
        RibbonFlyout                         ,
        RibbonItemSeparator                  ,
        RibbonCommandButton                  ,
        RibbonRoot                           ,
        RibbonContextualTabStates            ,
        RibbonTabSelectorSource              ,
        QuickAccessToolbars                  ,
        /// <summary>
        /// Kept last as the fallback for nodes of no recognised type.
        /// </summary>
        Unknown

    }
    # endregion

    # region Public Enums
    //Image State
    public enum TreeNodeImageIndex {
        //General
        Workspaces						= 0,
        Workspace						= 1,
        ToolBars						= 2,
        ToolBarOrFlyout					= 3,
        Menus							= 4,
        MenuOrSubMenu					= 5,
        PartialCUIFiles					= 6,
        PartialCUIFile					= 7,
        ShortcutMenus					= 8,
        ShortcutMenu					= 9,
        MouseButtons					= 10,
        MouseButtonClick				= 11,
        KeyboardShortCuts				= 12,
        ShortcutKeys					= 13,
        ShortcutKey						= 14,
        TemporaryOverrides				= 15,
        TemporaryOverride				= 16,
        LispFiles						= 17,
        LispFile						= 18,
        Legacy                          = 19,
        TabletMenus                     = 20,
        TabletButtons                   = 21,
        ScreenMenus                     = 22,
        ImageMenus                      = 23,
        DockableWindows                 = 24,
        NoIcon                          = 25,
        Command                         = 26,
        DoubleClickActions              = 27,
        DoubleClickAction               = 28,
        /// <summary>
        /// Adjacent to DoubleClickAction at 28 and keeps its own image slot.
        /// </summary>
        DoubleClickActionDup            = 29,

        /// <summary>
        /// The ESW entries from 30 to 48 form a consecutive block; a new one needs the next free
        /// index and a matching image.
        /// </summary>
        ESWCommandLine                  = 30,
        ESWProperties                   = 31,
        ESWToolPalettes                 = 32,
        ESWDCCenter                     = 33,
        ESWSheetSetManager              = 34,
        ESWInfoPalette                  = 35,
        ESWDbConnect                    = 36,
        ESWMarkUp                       = 37,
        ESWQuickCalc                    = 38,
        ESWExternalReferences           = 39,
        ESWVisualStyleManager           = 40,
        ESWDashboard                    = 41,
        ESWRenderSettings               = 42,
        ESWMaterials                    = 43,
        ESWMaterialEditor               = 44,
        ESWLightList                    = 45,
        ESWSunProperties                = 46,
        ESWLayerPropManager             = 47,
        ESWRibbon                       = 48,

        QuickProperties                 = 49,
        RolloverTooltips                = 50,

        //Ribbon Panel
        QuickAccessToolbars             = 51,
        QuickAccessToolbar              = 52,
        RibbonRoot                      = 53,
        RibbonTabs                      = 54,
        RibbonTab                       = 55,
        RibbonContextualTabStates       = 56,
        RibbonTabSelector               = 57,
        RibbonPanel                     = 58,
        RibbonSubPanel                  = 59,
        RibbonRow                       = 60,
        RibbonControl                   = 61,
        RibbonFlyout                    = 62,
        RibbonDialogBoxLauncher         = 63,

        /// <summary>
        /// Highest index; the image list needs at least 65 images for every value to resolve.
        /// </summary>
        AutoCAD                         = 64,

        // The names the quick-property and double-click nodes use for these images.
        QuickProperty = QuickProperties,
        RolloverTooltip = RolloverTooltips,
        DoubleClickActionMixed = DoubleClickActionDup
    }

    //Action on the dialog
    public enum AllowedDropType { Sibling, Child, Both, Stop };
    #endregion
    #region Internal Interfaces
    /// <summary>
    /// Lets a dragged tree item expose both its toolbar item and its owning toolbar.
    /// </summary>
    internal interface DragDropToolbarBase {
        ToolbarItemBase ToolbarItem { get; }
        Toolbar Toolbar { get; }
    }
    /// <summary>
    /// Exposes only the toolbar item, with no owning toolbar.
    /// </summary>
    internal interface DshbdToolPanelItem {
        ToolbarItemBase ToolbarItem { get; }
    }
    #endregion
}
