using System;

namespace Renritor.Plot.Api
{
    /// <summary>
    /// The modes under which PlotContext Rendering can be set. 
    /// </summary>
    /// <remarks>
    /// With the hindsight of the development of the new DisplayModel engine preparation and rendering
    /// will be split into two distinct processes. To: accomodate for this the old single mode option were
    /// combined in a Or-Flag. 
    /// </remarks>
    [Flags]
    public enum RenderingModeOptions
    {
        #region Preparation only options
        /// <summary>
        /// This option is the first part of the default value and can be used
        /// to explicitly define that multi-DM-Maps should be handled through
        /// the auto-plotting features of forms. If the TBP-Com in not loaded
        /// and auto plotting is not available, this will effectively disable
        /// any preview
        /// </summary>
        MultiDmMapAutoHandling = 1,

        /// <summary>
        /// Not currently used by any code
        /// Other options where to provide the information as a block to another API
        /// </summary>
        MultiDmMapAsBlockOnly = 2,

        /// <summary>
        /// By default, plotting is handled by removing the main map contents
        /// to avoid problems from layer visibility setting and clipping
        /// 
        /// Use this option to disable this behaviour and leave the main map
        /// contents untouched
        /// </summary>
        MergePlotWithMainMap = 4,

        /// <summary>
        /// By default, plotting is handled by removing the main map if plot viewport
        /// doesn't intersect main map extents.
        /// 
        /// Use this option to disable this behaviour and leave the Plot map untouched
        /// </summary>
        KeepEmtyPlotMap = 16,

        /// <summary>
        /// By default, plotting is handled by removing all the main map
        /// contents if the plot viewport does not intersect the extent of the main map.
        /// 
        /// Use this option to disable this behaviour called for and leave the
        /// dm maps untouched.
        /// </summary>
        KeepEmptyPlotMapDmMaps = 8,

        /// <summary>
        /// If AdoptDrawing is passed, then TbVariables from the drawing will be copied
        /// into the current configuration
        /// </summary>
        AdoptDrawing = 64,

        /// <summary>
        /// If ReusedDrawing is passed then the drawing from the TBPlotUI selection 
        /// will be used.
        /// </summary>
        ReuseDrawing = 32,
        #endregion

        #region Rendering only options

        #region Inlcuded optional rendering options in default mode
        /// <summary>
        /// If ApplyMapSpatialFilters is passed, then the spatial-filter is applied (if the map 
        /// containes one). Will slow down preview rendering quite considerably
        /// </summary>
        ApplyMapSpatialFilters = 128,

        /// <summary>
        /// If PlaceHolderBlockPreview is passed, a maximum of two
        /// blocks are parsed an presented from the selected PlotMap
        /// </summary>
        PlaceHolderBlockPreview = 256,

        /// <summary>
        /// If ApplyPlaceHolderOpacity is passed, then the opacity of the blocks
        /// in the place holders will be set to this of the place holder block
        /// this is done by encasing them in the correct opacity modification
        /// blocks.
        /// </summary>
        ApplyPlaceHolderOpacity = 512,

        /// <summary>
        /// If this option is used, then the drawing in the Plot Map will be rotated to
        /// the orientation described in the plot map, converting the plot map YWidthDeg
        /// and YWidthMm to XWidthDeg and XWidthMm for rendering.
        /// In this case the whole drawing is rotated, exectly the same way as the
        /// separate block in the place holders is rotated.
        /// </summary>
        RotateDwgToPlotHorizontal = 1024,
        #endregion

        #region Further rendering options (named by the renderer; their values follow the ones above)
        /// <summary>A map place holder of several display model maps handles all of them automatically.</summary>
        MultiDmMapAutoHandlingAll = 2048,

        /// <summary>External drawings keep their own block definition mode.</summary>
        RetainExtInBlockDefMode = 4096,

        /// <summary>The generated maps are inserted as drawings (blocks) instead of map objects.</summary>
        InsertGeneratedMphsAsAutoCadDrawings = 8192,

        /// <summary>The plot drawing's rotation is applied.</summary>
        ApplyPlotDwgRotation = 16384,

        /// <summary>The layout's draw order is arranged after rendering.</summary>
        ArrangeLayoutDrawOrder = 32768,

        /// <summary>The display model maps' layers are not drawn.</summary>
        SuppressDmMapLayers = 65536,

        /// <summary>No map of the map add-on is made: the maps are merged into the plot.</summary>
        SuppressAcMapMap = 131072,

        /// <summary>A new map is made for each spatial extraction.</summary>
        ExtractSpatialQuantity = 262144,

        /// <summary>External drawings keep their context (child layers, filters) in the block.</summary>
        RetainExtInBlockContext = 524288,
        #endregion

        #region Part of Default mode only
        /// <summary>
        /// This option is the on half of the default render and prep mode
        /// </summary>
        ///<remarks>
        /// The option to ignore the scale, opacity and geometry is deprecated if the bitwise option
        /// is not set. Otherwise the plotting api would not contain any extent and would generate empty
        /// plots in all zoom levels. 
        ///</remarks>
        Default = ApplyPlaceHolderOpacity | ApplyMapSpatialFilters | AdoptDrawing |
                  MultiDmMapAutoHandling
        #endregion
        #endregion
    }
}
