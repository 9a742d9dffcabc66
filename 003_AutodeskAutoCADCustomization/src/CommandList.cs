/*
 * Builds and orders a typed list of CommandListEntry objects that describe toolbar and ribbon
 * controls for the customization UI. populateControlElements works in two passes. First it appends
 * a toolbar entry for each ControlType below kNav3DViewCombo whose resource id, taken from
 * GetFlagForControlType, passes Utils.IsFlagOn. Then it appends one entry per ribbon control
 * reported by RibbonContent.GetAllRibbonControls, which it caches per instance in
 * _ribbonControlDict. Each entry points to a DummyCustomizationSection named by kControl or
 * kRibbonControl and to a CommandListFilter for its element kind. Sort then reorders the stored
 * entries in place through CommandListEntryComparer, by name or by source, in either direction.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;

using Autodesk.AutoCAD.Customization;
using Autodesk.AutoCAD.Interop.Common;
using Autodesk.AutoCAD.Internal;
using Autodesk.AutoCAD.Internal.Customization;
using Autodesk.AutoCAD.Interop;
using Autodesk.AutoCAD.Internal.Windows;
using Autodesk.Windows;

using ACUI18 = Autodesk.AutoCAD.Internal.Customization;

namespace Autodesk.AutoCAD.Customization
{
    /// <summary>
    /// Strongly typed collection over CollectionBase: entries go in through Add or the indexer and
    /// come back out cast to CommandListEntry. Nothing in this class ever clears the list.
    /// </summary>
    public class CommandList : CollectionBase
    {
        /// <summary>
        /// Resource ids that GetFlagForControlType hands to Utils.IsFlagOn to decide whether a
        /// toolbar control is listed. Several of these numbers come back in the groups below, so
        /// two different names can stand for the same id.
        /// </summary>
        private const uint IDS_STR_MLDSTYLECONTROL_ON = 233;
        private const uint IDS_STR_NAMEDVIEWCONTROL_ON = 287;
        private const uint IDS_STR_VIEWCONTROL_ON = 288;

        /// <summary>
        /// The color, dim style, layer and linetype values 289 to 292 are shared with constants
        /// further down, including the triplet and unused-in-toolbars groups.
        /// </summary>
        private const uint IDS_STR_COLORCONTROL_ON = 289;
        private const uint IDS_STR_DIMSTYLECONTROL_ON = 290;
        private const uint IDS_STR_LAYERCONTROL_ON = 291;
        private const uint IDS_STR_LTYPECONTROL_ON = 292;
        private const uint IDS_STR_LINEWEIGHTCONTROL_ON = 293;
        private const uint IDS_STR_MREDO_R_ON = 294;
        private const uint IDS_STR_MREDO_U_ON = 295;
        private const uint IDS_STR_PLOTSTYLECONTROL_ON = 296;
        private const uint IDS_STR_REFBLKNAMECONTROL_ON = 297;
        private const uint IDS_STR_TBLSTYLECONTROL_ON = 298;  // not used any more
        private const uint IDS_STR_TEXTSTYLECONTROL_ON = 299;
        private const uint IDS_STR_UCSCONTROL_ON = 300;
        private const uint IDS_STR_VIEWPORTSCALECONTROL_ON = 301;
        private const uint IDS_STR_WORKSPACESCONTROL_ON = 302;

        private const uint IDS_STR_CONTENTSEARCHCONTROL_ON = 305;

        // Render Presets Manager
        private const uint IDS_STR_DB_3DN_COMBO_CONTROL = 287;
        /// <summary>
        /// IDS_STR_DB_3DN_COMBO_CONTROL above and the two triplet constants take 287, 288 and 289,
        /// the same values as the named-view, view and color flags. So the flag
        /// GetFlagForControlType returns for kNav3DViewCombo is numerically this combo id.
        /// </summary>
        private const uint IDS_STR_DB_3DN_POINT_TRIPLET1_CONTROL = 288;
        private const uint IDS_STR_DB_3DN_POINT_TRIPLET2_CONTROL = 289;
        private const uint IDS_STR_DB_RENDER_PROGRESS_CONTROL = 318;
        private const uint IDS_STR_DB_RENDER_STYLE_CONTROL = 375;

        private const uint IDS_STR_DB_2D_LAYER_FILTER_COMBO_CONTROL = 329;

        private const uint IDS_STR_FINDTEXTCONTROL_ON = 331;

        // Render Presets Manager
        private const uint IDS_STR_RENDEROUTPUTFILETOGGLEBUTTON = 333;
        private const uint IDS_STR_RENDEROUTPUTFILEBUTTON = 334;

        // Toolbar controls
        private const uint IDS_STR_TOOLPALETTETOGGLE = 335;
        private const uint IDS_STR_PROPERTIESTOGGLE = 336;
        private const uint IDS_STR_QUICKCALCTOGGLE = 337;
        private const uint IDS_STR_EXTERNALREFERENCESTOGGLE = 338;
        private const uint IDS_STR_SHEETSETMANAGERTOGGLE = 339;
        private const uint IDS_STR_MARKUPSETMANAGERTOGGLE = 340;
        private const uint IDS_STR_DESIGNCENTERTOGGLE = 341;
        private const uint IDS_STR_LIGHTSTOGGLE = 342;
        private const uint IDS_STR_MATERIALSTOGGLE = 343;
        private const uint IDS_STR_VISUALSTYLESTOGGLE = 344;
        private const uint IDS_STR_ADVANCEDRENDERSETTINGSTOGGLE = 345;
        private const uint IDS_STR_DBCONNECTTOGGLE = 346;
        private const uint IDS_STR_DRAWINGSTATUSBARTOGGLE = 348;


        // Ribbon controls
        private const uint IDS_STR_RIBBONTEXTBOX = 349;
        private const uint IDS_STR_VISUALSTYLECOMBO = 351;
        private const uint IDS_STR_TABLESTYLECOMBO = 352;
        private const uint IDS_STR_LINETYPECOMBO = 353;
        private const uint IDS_STR_LINEWEIGHTCOMBO = 354;
        private const uint IDS_STR_TEXTSTYLECOMBO = 355;
        private const uint IDS_STR_DIMENSIONSTYLECOMBO = 356;
        private const uint IDS_STR_MULTILEADERSTYLECOMBO = 357;
        private const uint IDS_STR_VIEWPORTLIST = 358;
        private const uint IDS_STR_RENDERPRESETLIST = 359;
        private const uint IDS_STR_OUTPUTSIZELIST = 360;
        private const uint IDS_STR_PLOTSTYLECOMBO = 361;
        private const uint IDS_STR_VISUALSTYLEEDGECOLOR = 362;
        private const uint IDS_STR_VISUALSTYLEOBSCUREDEDGETOGGLE = 363;
        private const uint IDS_STR_VISUALSTYLEOBSCUREDEDGECOLOR = 364;
        private const uint IDS_STR_VISUALSTYLEINTERSECTIONEDGETOGGLE = 365;
        private const uint IDS_STR_VISUALSTYLEINTERSECTIONEDGECOLOR = 366;
        private const uint IDS_STR_LOCKEDLAYERFADINGTOGGLE = 367;
        private const uint IDS_STR_LOCKEDLAYERFADINGSLIDER = 368;
        private const uint IDS_STR_VISUALSTYLEEDGEOVERHANGTOGGLE = 369;
        private const uint IDS_STR_VISUALSTYLEEDGEOVERHANGSLIDER = 370;
        private const uint IDS_STR_VISUALSTYLEEDGEJITTERTOGGLE = 371;
        private const uint IDS_STR_VISUALSTYLEEDGEJITTERSLIDER = 372;
        private const uint IDS_STR_VISUALSTYLESILOUETTEEDGESJITTERTOGGLE = 373;
        private const uint IDS_STR_VISUALSTYLESILOUETTEEDGESJITTERSLIDER = 347;
        private const uint IDS_STR_LIGHTSDATESLIDER = 350;
        private const uint IDS_STR_LIGHTSTIMESLIDER = 330;
        private const uint IDS_STR_LIGHTSBRIGHTNESSSLIDER = 326;
        private const uint IDS_STR_LIGHTSCONTRASTSLIDER = 327;
        private const uint IDS_STR_LIGHTSMIDTONESSLIDER = 328;
        private const uint IDS_STR_RENDERQUALITYSLIDER = 320;
        private const uint IDS_STR_NAV3DLENSLENGTHSLIDER = 321;
        private const uint IDS_STR_NAV3DSTEPSIZESLIDER = 322;
        private const uint IDS_STR_NAV3DSTEPVELOCITYSLIDER = 323;

        private const uint IDS_STR_TFONTSIZECOMBO = 317;
        private const uint IDS_STR_OPENDRAWINGSLIST = 315;
        private const uint IDS_STR_STATUSBARPANESCHECKLIST = 316;
        private const uint IDS_STR_RIBBONLOCKINGBUTTON = 325;
        private const uint IDS_STR_OBJECTCOLORCOMBO = 324;
        private const uint IDS_STR_SUNPROPERTIESTOGGLE = 374;
        private const uint IDS_STR_DEFAULTLIGHTINGTOGGLE = 376;
        private const uint IDS_STR_SUNSTATUSENABLEDTOGGLE = 319;
        private const uint IDS_STR_ISXRAYMODETOGGLE = 309;
        private const uint IDS_STR_DRAWINGRECOVERYMANAGERTOGGLE = 310;

        private const uint IDS_STR_LAYERSTATECOMBO = 311;
        private const uint IDS_STR_LIGHTGLYPHDISPLAYTOGGLE = 312;
        private const uint IDS_STR_CAMERASDISPLAYTOGGLE = 313;
        private const uint IDS_STR_LAYERTOGGLE = 314;

        // Unused in toolbars
        private const uint IDS_STR_RIBBONFINDTEXTCONTROL = 290;
        /// <summary>
        /// Together with IDS_STR_RIBBONFINDTEXTCONTROL above, these reuse 290, 291 and 292, the
        /// values of the dim style, layer and linetype flags.
        /// </summary>
        private const uint IDS_STR_RIBBONTEXTBOXITEM = 291;
        private const uint IDS_STR_RENDEROUTPUTFILETEXTBOX = 292;

        private const uint IDS_STR_VIEWCUBETOGGLE = 377;
        private const uint IDS_STR_COMMANDLINETOGGLE = 378;

        /// <summary>
        /// Control name strings returned by GetStringForControlType. ACADTB_FINDTEXTCOMBOCONTROL
        /// and ACADTB_FINDTEXTCONTROL hold the same text, and only the latter is returned there.
        /// </summary>
        private const string ACADTB_LAYERCONTROL = "LayerControl";
        private const string ACADTB_LINETYPECONTROL = "LineTypeControl";
        private const string ACADTB_LINEWEIGHTCONTROL = "LineWeightControl";
        private const string ACADTB_OPTCOLORCONTROL = "OPTColorControl";
        private const string ACADTB_REFBLKNAMECONTROL = "RefblknameControl";
        private const string ACADTB_VIEWPORTSCALECONTROL = "ViewportScaleControl";
        private const string ACADTB_VIEWCONTROL = "ViewControl";
        private const string ACADTB_PLOTSTYLECONTROL = "PlotStyleControl";
        private const string ACADTB_UCSCONTROL = "UCSControl";
        private const string ACADTB_DIMSTYLECONTROL = "DimStyleControl";
        private const string ACADTB_TXTSTYLECONTROL = "TxtStyleControl";
        private const string ACADTB_TBLSTYLECONTROL = "TblStyleControl";
        private const string ACADTB_MLDSTYLECONTROL = "MldStyleControl";
        private const string ACADTB_NAMEDVIEWCONTROL = "NamedViewControl";
        private const string ACADTB_UNDOSKINNYBUTTONCONTROL = "UndoSkinnyButtonControl";
        private const string ACADTB_REDOSKINNYBUTTONCONTROL = "RedoSkinnyButtonControl";
        private const string ACADTB_WORKSPACESCONTROL = "WorkspacesControl";
        private const string ACADTB_FINDTEXTCOMBOCONTROL = "FindTextControl";
        private const string ACADTB_FINDTEXTCONTROL = "FindTextControl";
        private const string ACADTB_CONTENTSEARCHCONTROL = "ContentSearchControl";
        private const string ACADDB_CUSTOMCONTROL = "CustomControl";
        private const string ACADDB_3DNAVVIEWCOMBOCTRL = "3DNavViewComboCtrl";
        private const string ACADDB_3DNAVZOOMSLIDERCONTROL = "Nav3DLensLengthSlider";
        private const string ACADDB_3DNAVSTEPSIZESLIDERCONTROL = "Nav3DStepSizeSlider";
        private const string ACADDB_3DNAVSTEPSPERSECSLIDERCONTROL = "Nav3DStepVelocitySlider";
        private const string ACADDB_3DNAVPOINTTRIPLET1 = "3DNavPointTriplet1";
        private const string ACADDB_3DNAVPOINTTRIPLET2 = "3DNavPointTriplet2";
        private const string ACADDB_LIGHTSLIDERCONTROL1 = "LightsDateSlider";
        private const string ACADDB_LIGHTSLIDERCONTROL2 = "LightsTimeSlider";
        private const string ACADDB_LIGHTSLIDERCONTROL3 = "LightsBrightnessSlider";
        private const string ACADDB_LIGHTSLIDERCONTROL4 = "LightsContrastSlider";
        private const string ACADDB_LIGHTSLIDERCONTROL5 = "LightsMidTonesSlider";
        private const string ACADDB_LIGHTCOLORCORRECTCTRL = "LightColorCorrectCtrl";
        private const string ACADDB_RENDERSTYLECONTROL = "RenderPresetList";
        private const string ACADDB_RENDERPROGRESSCONTROL = "RenderProgressControl";
        private const string ACADDB_RENDERIMAGEQUALITYCONTROL = "RenderQualitySlider";
        private const string ACADDB_RENDEROUTPUTFILECONTROL = "RenderOutputFileButton";
        private const string ACADDB_RENDEROUTPUTSIZECONTROL = "OutputSizeList";
        private const string ACADDB_VSSTYLESCOMBOCONTROL = "VisualStyleCombo";
        private const string ACADDB_VSEDGECOLORCONTROL = "VisualStyleEdgeColor";
        private const string ACADDB_VSEDGEOVERHANGSLIDERCONTROL = "VisualStyleEdgeOverhangSlider";
        private const string ACADDB_VSJITTEREDGESLIDERCONTROL = "VisualStyleEdgeJitterSlider";
        private const string ACADDB_VSSILHOUETTEEDGEWIDTHSLIDERCONTROL = "VisualStyleSilouetteEdgesJitterSlider";
        private const string ACADDB_VSOBSCUREDEDGECOLORCONTROL = "VisualStyleObscuredEdgeColor";
        private const string ACADDB_VSINTERSECTIONEDGECOLORCONTROL = "VisualStyleIntersectionEdgeColor";
        private const string ACADDB_LAYERSTATECOMBOCONTROL = "LayerStateCombo";
        private const string ACADDB_LAYERLOCKTRANSPARENCYSLIDERCONTROL = "LockedLayerFadingSlider";
        private const string ACADDB_LAYERFILTERCOMBOCONTROL = "LayerFilterComboControl";
        private const string ACADDB_TEXTHEIGHTCOMBOCONTROL = "IPEFontSizeCombo";

        /// <summary>
        /// Localized captions read from LocalResources on every access rather than cached.
        /// populateControlElements uses them to name the DummyCustomizationSection objects that the
        /// toolbar and ribbon entries refer to.
        /// </summary>
        internal static string kControl { get { return LocalResources.GetString("DLG_CONTROL"); } }
        internal static string kRibbonControl { get { return LocalResources.GetString("DLG_RIBBONCONTROL"); } }

        /// <summary>
        /// Maps a ribbon control Id to its Name. It is built on the first populateControlElements
        /// call and reused by later calls on the same instance, so ribbon controls that appear
        /// afterwards are not picked up by this object.
        /// </summary>
        private System.Collections.Generic.Dictionary<string, string> _ribbonControlDict;

        /// <summary>
        /// Maps a control type to the resource id that gates its toolbar entry. Types without a
        /// case, such as kCustomControl or kLightsDate, get 0. Some cases reuse another control's
        /// id: kNav3DViewCombo yields 287 and kNav3DPointTriplet1 yields 288, and
        /// kNav3DPointTriplet2's own constant is 289, the same number as the color flag.
        /// </summary>
        private static uint GetFlagForControlType(ControlType type)
        {
            switch (type)
            {
                case ControlType.kLayer:
                    return (IDS_STR_LAYERCONTROL_ON);
                case ControlType.kLinetype:
                    return (IDS_STR_LTYPECONTROL_ON);
                case ControlType.kColor:
                    return (IDS_STR_COLORCONTROL_ON);
                case ControlType.kLineweight:
                    return (IDS_STR_LINEWEIGHTCONTROL_ON);
                case ControlType.kBlockRef:
                    return (IDS_STR_REFBLKNAMECONTROL_ON);
                case ControlType.kScale:
                    return (IDS_STR_VIEWPORTSCALECONTROL_ON);
                case ControlType.kView:
                    return IDS_STR_VIEWCONTROL_ON;
                case ControlType.kPlotStyle:
                    return (IDS_STR_PLOTSTYLECONTROL_ON);
                case ControlType.kUcs:
                    return (IDS_STR_UCSCONTROL_ON);
                case ControlType.kDimStyle:
                    return (IDS_STR_DIMSTYLECONTROL_ON);
                case ControlType.kTextStyle:
                    return (IDS_STR_TEXTSTYLECONTROL_ON);
                case ControlType.kTableStyle:
                    // So kTableStyle is gated by the same flag, 289, as kColor.
                    return (IDS_STR_COLORCONTROL_ON);    // reusing same resource name as xml was out of date.
                case ControlType.kNamedView:
                    return (IDS_STR_NAMEDVIEWCONTROL_ON);
                case ControlType.kUndo:
                    return (IDS_STR_MREDO_U_ON);
                case ControlType.kRedo:
                    return (IDS_STR_MREDO_R_ON);
                case ControlType.kWorkspaces:
                    return (IDS_STR_WORKSPACESCONTROL_ON);
                case ControlType.kMldStyle :
                    return IDS_STR_MLDSTYLECONTROL_ON;
                case ControlType.kFindText:
                    return IDS_STR_FINDTEXTCONTROL_ON;
                case ControlType.kContentSearch:
                    return IDS_STR_CONTENTSEARCHCONTROL_ON;

                case ControlType.kNav3DViewCombo:
                    return IDS_STR_NAMEDVIEWCONTROL_ON;
                case ControlType.kNav3DPointTriplet1:
                    return IDS_STR_VIEWCONTROL_ON;
                case ControlType.kNav3DPointTriplet2:
                    return (IDS_STR_DB_3DN_POINT_TRIPLET2_CONTROL);
                case ControlType.kRenderProgress:
                    return (IDS_STR_DB_RENDER_PROGRESS_CONTROL);
                case ControlType.kLayerFilterCombo:
                    return IDS_STR_DB_2D_LAYER_FILTER_COMBO_CONTROL;
                case ControlType.kRenderStyle:
                    return (IDS_STR_DB_RENDER_STYLE_CONTROL);

                default:
                    // The 0 goes to Utils.IsFlagOn like any other id; this method does not exclude
                    // such types itself.
                    return 0;
            }
        }

        /// <summary>
        /// Public lookup from a control type to its control name string, for example kLayer gives
        /// "LayerControl" and kTextHeightCombo gives "IPEFontSizeCombo". It covers kCustomControl
        /// and the navigation, render, visual style and layer types that the flag map leaves out.
        /// Toolbar entries built in populateControlElements use controlType.ToString() as their id
        /// instead, so theirs is "kLayer", not this string.
        /// </summary>
        public static string GetStringForControlType(ControlType type)
        {
            switch(type)
            {
                case ControlType.kLayer :
                    return (ACADTB_LAYERCONTROL);
                case ControlType.kLinetype :
                    return (ACADTB_LINETYPECONTROL);
                case ControlType.kLineweight :
                    return (ACADTB_LINEWEIGHTCONTROL);
                case ControlType.kColor :
                    return (ACADTB_OPTCOLORCONTROL);
                case ControlType.kBlockRef :
                    return (ACADTB_REFBLKNAMECONTROL);
                case ControlType.kScale :
                    return (ACADTB_VIEWPORTSCALECONTROL);
                case ControlType.kView :
                    return (ACADTB_VIEWCONTROL);
                case ControlType.kPlotStyle :
                    return (ACADTB_PLOTSTYLECONTROL);
                case ControlType.kUcs :
                    return (ACADTB_UCSCONTROL);
                case ControlType.kDimStyle :
                    return (ACADTB_DIMSTYLECONTROL);
                case ControlType.kTextStyle:
                    return (ACADTB_TXTSTYLECONTROL);
                case ControlType.kTableStyle:
                    return (ACADTB_TBLSTYLECONTROL);
                case ControlType.kMldStyle :
                    return (ACADTB_MLDSTYLECONTROL);
                case ControlType.kNamedView :
                    return (ACADTB_NAMEDVIEWCONTROL);
                case ControlType.kUndo :
                    return (ACADTB_UNDOSKINNYBUTTONCONTROL);
                case ControlType.kRedo :
                    return (ACADTB_REDOSKINNYBUTTONCONTROL);
                case ControlType.kWorkspaces :
                    return (ACADTB_WORKSPACESCONTROL);
                case ControlType.kFindText:
                    return (ACADTB_FINDTEXTCONTROL);
                case ControlType.kContentSearch:
                    return (ACADTB_CONTENTSEARCHCONTROL);
                case ControlType.kCustomControl:
                    return (ACADDB_CUSTOMCONTROL);

                // Added for 3D Navigate panel
                case ControlType.kNav3DViewCombo:
                    return (ACADDB_3DNAVVIEWCOMBOCTRL);
                case ControlType.kNav3DLensLength:
                    return (ACADDB_3DNAVZOOMSLIDERCONTROL);
                case ControlType.kNav3DStepSize:
                    return (ACADDB_3DNAVSTEPSIZESLIDERCONTROL);
                case ControlType.kNav3DStepsPerSec:
                    return (ACADDB_3DNAVSTEPSPERSECSLIDERCONTROL);
                case ControlType.kNav3DPointTriplet1:
                    return (ACADDB_3DNAVPOINTTRIPLET1);
                case ControlType.kNav3DPointTriplet2:
                    return (ACADDB_3DNAVPOINTTRIPLET2);

                // Added for Render Presets panel
                case ControlType.kLightsDate :
                    return (ACADDB_LIGHTSLIDERCONTROL1);
                case ControlType.kLightsTime :
                    return (ACADDB_LIGHTSLIDERCONTROL2);
                case ControlType.kLightsBrightness :
                    return (ACADDB_LIGHTSLIDERCONTROL3);
                case ControlType.kLightsContrast :
                    return (ACADDB_LIGHTSLIDERCONTROL4);
                case ControlType.kLightsMidTones :
                    return (ACADDB_LIGHTSLIDERCONTROL5);
                case ControlType.kLightColorCorrectMode:
                    return (ACADDB_LIGHTCOLORCORRECTCTRL);
                case ControlType.kRenderStyle :
                    return (ACADDB_RENDERSTYLECONTROL);
                case ControlType.kRenderProgress :
                    return (ACADDB_RENDERPROGRESSCONTROL);
                case ControlType.kRenderQuality :
                    return (ACADDB_RENDERIMAGEQUALITYCONTROL);
                case ControlType.kRenderOutputFile :
                    return (ACADDB_RENDEROUTPUTFILECONTROL);
                case ControlType.kOutputSize :
                    return (ACADDB_RENDEROUTPUTSIZECONTROL);

                // Added for visual styles
                case ControlType.kVisualStyleCombo :
                    return (ACADDB_VSSTYLESCOMBOCONTROL);
                case ControlType.kVisualStyleEdgeColor :
                    return (ACADDB_VSEDGECOLORCONTROL);
                case ControlType.kVisualStyleEdgeOverhang :
                    return (ACADDB_VSEDGEOVERHANGSLIDERCONTROL);
                case ControlType.kVisualStyleEdgeJitter :
                    return (ACADDB_VSJITTEREDGESLIDERCONTROL);
                case ControlType.kVisualStyleSilhouetteEdges :
                    return (ACADDB_VSSILHOUETTEEDGEWIDTHSLIDERCONTROL);
                case ControlType.kVisualStyleObscuredEdgeColor :
                    return (ACADDB_VSOBSCUREDEDGECOLORCONTROL);
                case ControlType.kVisualStyleIntersectionEdgeColor :
                    return (ACADDB_VSINTERSECTIONEDGECOLORCONTROL);

                // Added for Layer States
                case ControlType.kLayerStateCombo :
                    return (ACADDB_LAYERSTATECOMBOCONTROL);
                case ControlType.kLayerLockTransparency :
                    return (ACADDB_LAYERLOCKTRANSPARENCYSLIDERCONTROL);
                case ControlType.kLayerFilterCombo :
                    return (ACADDB_LAYERFILTERCOMBOCONTROL);

                // Added for TextStylePanelMedium
                case ControlType.kTextHeightCombo:
                    return (ACADDB_TEXTHEIGHTCOMBOCONTROL);

                default :
                    // Any type without a case yields null, so a caller needs to check before using
                    // the result.
                    return (null);
            }
        }

        /// <summary>
        /// Goes through the protected List, so CollectionBase's validate and insert hooks run for
        /// each added entry.
        /// </summary>
        public void Add (CommandListEntry a)
        {
            List.Add (a);
        }

        /// <summary>
        /// Reads cast the stored object back to CommandListEntry. An index outside 0 to Count - 1
        /// throws ArgumentOutOfRangeException from the underlying list.
        /// </summary>
        public CommandListEntry this[int index]
        {
            get { return (CommandListEntry)List[index]; }
            set { List[index] = value; }
        }

        /// <summary>
        /// Toolbar path: the entry gets a null display name and carries only the enum member name
        /// as its id.
        /// </summary>
        private void addControlEntry (CustomizationSection cui, CommandListFilter filter, string id)
        {
            Add(new CommandListEntry(cui, id, filter, null));
        }

        /// <summary>
        /// Ribbon path: the display name is the Name the ribbon reported for that Id.
        /// </summary>
        private void addControlEntry(CustomizationSection cui, CommandListFilter filter, string id, string displayName)
        {
            Add(new CommandListEntry(cui, id, filter, displayName));
        }

        /// <summary>
        /// Appends to whatever the list already holds and removes nothing first, so two calls on
        /// one instance produce two sets of toolbar and ribbon entries. All toolbar entries are
        /// created before any ribbon entry, so until Sort runs the toolbar ones come first.
        /// </summary>
        public void populateControlElements(MenuGroup menuGroup)
        {
            // Filters and sections are created fresh on each call. Every entry of one kind from a
            // single call shares the same section and filter object.
            CommandListFilter ribbonFilter = new CommandListFilter(CommandListFilter.ControlElement.Ribbon);
            CommandListFilter toolbarControlFilter = new CommandListFilter(CommandListFilter.ControlElement.Toolbar);

            DummyCustomizationSection toolbarControlSection = new DummyCustomizationSection(kControl);
            DummyCustomizationSection ribbonControlSection = new DummyCustomizationSection(kRibbonControl);

            // Get the list of toolbar controls
            foreach( ControlType controlType in Enum.GetValues(typeof(ControlType)) )
            {
                // The cutoff depends on the declared numeric order of ControlType: kCustomControl
                // and every member whose value is at or above kNav3DViewCombo are left out of this
                // pass. Reordering the enum changes which types can get a toolbar entry here.
                if ((controlType == ControlType.kCustomControl) || (((int)controlType) >= (int)ControlType.kNav3DViewCombo))
                    continue;   // These are added in the next section below.

                // An entry is added only when this check passes, and its id is the enum member
                // name, such as "kLayer".
                if ( Utils.IsFlagOn(GetFlagForControlType(controlType), true) )
                {
                    LocalResources.GetString("PROP_Value_" + controlType.ToString());
                    addControlEntry(toolbarControlSection, toolbarControlFilter, controlType.ToString());
                }
            }

            // Get the list of ribbon controls
            if (_ribbonControlDict == null)
            {
                // 150 is only the starting capacity; the map grows if the ribbon reports more
                // controls than that.
                _ribbonControlDict = new System.Collections.Generic.Dictionary<string, string>(150);

                var controls = Autodesk.AutoCAD.Internal.Windows.RibbonContent.GetAllRibbonControls();
                // A null result leaves the map empty but non-null, so no ribbon entries are added
                // on this call or any later call on the same instance.
                if( controls != null )
                {
                    foreach (var item in controls)
                    {
                        // Ids act as keys, so a repeated Id makes Dictionary.Add throw
                        // ArgumentException and ends population at that point.
                        _ribbonControlDict.Add(item.Id, item.Name);

                        if (CustomizationSection.IsQuadatorBldEnv() && item.Id != ACADTB_LAYERCONTROL)
                        {
                        }
                    }
                }
            }

            // Entries are added in dictionary enumeration order, which is not a sort by name;
            // callers that need a set order use Sort afterwards.
            foreach (var kvp in _ribbonControlDict)
            {
                    addControlEntry(ribbonControlSection, ribbonFilter, kvp.Key, kvp.Value);
            }
        }

        //
        //  Sort()
        //
        // Type-safe custom Sort method that allows client to specify IComparer
        // (which uses the Compare() method) to be used for the sort.

        internal void Sort(CommandListEntryComparer.ColumnName column, bool ascending)
        {
            //  We don't need to sort an empty list or a list with one member.
            if (List.Count < 2)
                return;

            // Example: with column Name and ascending false, the comparer swaps its arguments, so
            // entries named "ARC" and "LINE" end up as LINE then ARC. InnerList is an ArrayList,
            // and its Sort is not stable, so entries with equal keys may change their relative
            // order.
            CommandListEntryComparer comparer = new CommandListEntryComparer(column, ascending);

            //  Use InnerList because we don't want to invoke the set and get accessors
            InnerList.Sort(comparer);
        }

    }

    //  CommandListEntryComparer
    //
    //  Use to compare two CommandListEntrys when doing a sort so we can
    //  specify which column should be used for the comparison.

    class CommandListEntryComparer : IComparer
    {
        /// <summary>
        /// Name selects CommandListEntry.CommandName and Source selects CommandListEntry.Source.
        /// Any value other than Name falls into the Source branch in Compare.
        /// </summary>
        public enum ColumnName { Name = 0, Source = 1 };

        /// <summary>
        /// Both fields are fixed by the constructor and read on every comparison, so one comparer
        /// instance serves exactly one column and direction.
        /// </summary>
        ColumnName m_column;
        bool m_ascending;

        public CommandListEntryComparer(ColumnName column, bool ascending)
        {
            m_column = column;
            m_ascending = ascending;
        }


        //  Compare()
        //
        //  Uses the Compare() method which comes for free
        //  on strings to return the result of the comparison.

        public int Compare(object x, object y)
        {
            // Both arguments are cast to CommandListEntry, so any other object in the list throws
            // InvalidCastException during Sort. String.Compare sorts null before any string and
            // uses the current culture's rules.
            String sx;
            String sy;

            if (m_column == ColumnName.Name)
            {
                sx = ((CommandListEntry)x).CommandName;
                sy = ((CommandListEntry)y).CommandName;
            }
            else  // ColumnName.Source
            {
                sx = ((CommandListEntry)x).Source;
                sy = ((CommandListEntry)y).Source;
            }

            // Descending order comes from swapping the arguments rather than negating the result.
            // Ascending, Compare("Arc", "Line") is negative, so Arc goes first; descending, "Line"
            // is compared with "Arc", which is positive, so Line goes first.
            if (!m_ascending)
                return String.Compare(sy, sx);

            return String.Compare(sx, sy);
        }

    }
}
