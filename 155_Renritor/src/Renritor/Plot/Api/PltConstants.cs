/*
 * Shared constants for the plot code: AutoCAD system variable names, string keys tied to plot
 * layouts, viewports, layers, blocks and block references, a few layer names, the plot command
 * string and numeric limits. Because they are const, their values are compiled into every assembly
 * that uses them.
 */
using System;

namespace Renritor.Plot.Api
{
    public class PltConstants
    {
        #region QuadatorSystemVariables

        /// <summary>
        /// Names of AutoCAD system variables; they must match the host's spelling exactly.
        /// </summary>
        public const string QuadatorCVPORT = "CVPORT";
        public const string QuadatorUCSFOLLOW = "UCSFOLLOW";
        public const string QuadatorBACKGROUNDPLOT = "BACKGROUNDPLOT";
        public const string QuadatorTILEMODE = "TILEMODE";
        

        #endregion QuadatorSystemVariables
        
        #region PltConstants

        // Don't use - will be removed in TB2012
        [Obsolete("Don't use - will be removed in TB2012", false)]
        public const string MainViewportKey = "ADSK_RENRITOR_PLOT_MAIN_VIEWPORT";

        // Don't use - will be removed in TB2012
        [Obsolete("Don't use - will be removed in TB2012", false)]
        public const string BatchPlotOverrideKey = "ADSK_RENRITOR_DISABLEPLOTTOFILE";
        
        /// <summary>
        /// AutoCAD's default layer, which exists in every drawing and cannot be deleted.
        /// </summary>
        public const string QuadatorNullLayerName = "0";
        public const string MapGisEntitiesLayerName = "ACMAPDMGISENTITIES";
        public const string PlotViewportMarkerKey = "ADSK_RENRITOR_PLOT_VIEWPORT";
        public const string PlotViewportPlotMapFidKey = "ADSK_RENRITOR_PLOT_VIEWPORT_MAP_FID";
        public const string PlotAcMapFidKey = "ADSK_RENRITOR_PLOT_ACMAP_FID";
        public const string EntityTargetViewportKey = "ADSK_RENRITOR_PLOT_ENTITY_TARGET_VIEWPORT_ID";
        public const string LayoutMarkerKey = "ADSK_RENRITOR_PLOT_MAIN_LAYOUT";
        public const string LayoutFidKey = "ADSK_RENRITOR_PLOT_FID";
        public const string PlotLayerMarkerKey = "ADSK_RENRITOR_PLOT_LAYER";
        public const string PlotBlockReferenceMarkerKey = "ADSK_RENRITOR_PLOT_BLOCK_REFERENCE";
        public const string PlotLayerTypeKey = "ADSK_RENRITOR_PLOT_LAYER_TYPE";
        public const string PlotBlockReferenceTypeKey = "ADSK_RENRITOR_PLOT_BLOCK_REFERENCE_TYPE";
        public const string PlotLayerMapFidKey = "ADSK_RENRITOR_PLOT_LAYER_MAP_FID";
        public const string PlotBlockReferenceMapFidKey = "ADSK_RENRITOR_PLOT_BLOCK_REFERENCE_MAP_FID";
        public const string PlotBlockMarkerKey = "ADSK_RENRITOR_PLOT_BLOCK";
        public const string PlotBlockTypeKey = "ADSK_RENRITOR_PLOT_BLOCK_TYPE";
        public const string PlotBlockMapFidKey = "ADSK_RENRITOR_PLOT_BLOCK_MAP_FID";
        public const string LayoutPlotterKey = "ADSK_RENRITOR_PLOT_PLOTTER";
        public const string LayoutPaperKey = "ADSK_RENRITOR_PLOT_PAPER";
        /// <summary>
        /// Includes the leading dot, so it can be appended directly to a base file name.
        /// </summary>
        public const string DISPLAYMODELEXTENSION = ".tbdm";
        /// <summary>
        /// AutoCAD does not plot objects on DEFPOINTS, so anything placed there shows on screen but
        /// not in plotted output.
        /// </summary>
        public const string MapLegendLayerName = "DEFPOINTS";

        #endregion PltConstants
        
        /// <summary>
        /// The leading underscore asks for the non-localized command name, and the trailing newline
        /// acts as Enter when the string is sent to the command line.
        /// </summary>
        public const string PLOT_DIALOG_COMMAND = "_PLOT" + "\n";


        /// <summary>
        /// Value in AutoCad can be from 1 to MaxLayoutNameLength symbols
        /// </summary>
        public const int MaxLayoutNameLength = 50;

        /// <summary>
        /// Sentinel value for an id that was not found.
        /// </summary>
        internal const long NotFoundId = -1L;
        /// <summary>
        /// Indexing here starts at 1, not 0.
        /// </summary>
        internal const int StartIndex = 1;
    }
}
