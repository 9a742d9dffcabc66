/*
 * Holds the enumerations used for customization settings and ribbon controls. Many members carry a
 * Description attribute whose string key can be read by reflection-based code. XmlSerializer
 * writes a member under its own name unless an XmlEnum attribute gives another.
 * ContainerCloneAction and ControlType add alias members that reuse earlier values, so one value
 * can have several names. Such names compare equal, cannot both be case labels in one switch, and
 * Enum.ToString may return any of them.
 */
using System.ComponentModel;
using System.Xml.Serialization;

namespace Autodesk.AutoCAD.Customization
{
	/// <summary>
	/// Values are implicit (BUTTONS 0, AUX 1, BUTTONPREFIX_DIGITIZER 2), so inserting or reordering
	/// members changes which member a stored integer maps to.
	/// </summary>
	public enum BUTTONPREFIX
	{
		BUTTONS,
		AUX,
		BUTTONPREFIX_DIGITIZER,
	}

	/// <summary>
	/// Only the first three members define new values (Replace 0, Rename 1, Check 2). The alias
	/// block reuses them, and each member without an initializer continues from the one before it,
	/// which fixes the later numbers.
	/// </summary>
	public enum ContainerCloneAction
	{
		// replace children with clones
		Replace,

		// rename clones and then add to a copy of the contianer
		Rename,

		// simple check to determine if clone will be necc.
		Check,
		// The editor's names for these actions, and the ones it adds: clone or reference a
		// container, duplicate or copy one.
		REPLACE = Replace,
		/// <summary>
		/// replaceContainers, like REPLACE, equals Replace, so a test against any one of the three
		/// names accepts all three.
		/// </summary>
		replaceContainers = Replace,
		RENAME = Rename,
		NOTIFY = Check,
		/// <summary>
		/// Clone has no initializer and follows NOTIFY, which is 2, so Clone is 3, Reference 4,
		/// duplicateContainers 5 and copyContainers 6; adding a member before them shifts these
		/// numbers.
		/// </summary>
		Clone,
		Reference,
		duplicateContainers,
		copyContainers,
		// A transfer between files asks on a name clash (Rename, Rename all, Replace, ...), as Check.
		Rename_RenameAll = Check,
	}

	/// <summary>
	/// The explicit values 0 and 1 make default(DefaultDisplay) DoNotAddToWorkspace, so a field
	/// that is never assigned reads as that member.
	/// </summary>
	[XmlType()]
	public enum DefaultDisplay
	{
		[Description("PROP_Value_Hide")]
		DoNotAddToWorkspace = 0,
		[Description("PROP_Value_Show")]
		AddToWorkspace = 1,
	}

	/// <summary>
	/// Internal to this assembly; the member names are the XML text, except where XmlEnum gives a
	/// combined form.
	/// </summary>
	[System.Xml.Serialization.XmlTypeAttribute()]
	internal enum AcceleratorKey
	{
		/// <summary>
		/// NONE is 0 and so the default, and it carries no Description, so code reading that
		/// attribute finds none for it.
		/// </summary>
		NONE,
		[System.ComponentModel.Description("JT_Key_Shift")]
		SHIFT,
		[System.ComponentModel.Description("JT_Key_Ctrl")]
		CTRL,
		[System.ComponentModel.Description("JT_Key_Alt")]
		ALT,
		/// <summary>
		/// XmlSerializer writes this member as SHIFT+CTRL and, on reading, accepts only that text,
		/// not SHIFTCTRL; the three combinations below follow the same rule.
		/// </summary>
		[System.Xml.Serialization.XmlEnumAttribute("SHIFT+CTRL")]
		[System.ComponentModel.Description("JT_Key_Ctrl_Shift")]
		SHIFTCTRL,
		[System.Xml.Serialization.XmlEnumAttribute("SHIFT+ALT")]
		[System.ComponentModel.Description("JT_Key_Shift_Alt")]
		SHIFTALT,
		[System.Xml.Serialization.XmlEnumAttribute("CTRL+ALT")]
		[System.ComponentModel.Description("JT_Key_Ctrl_Alt")]
		CTRLALT,
		[System.Xml.Serialization.XmlEnumAttribute("SHIFT+CTRL+ALT")]
		[System.ComponentModel.Description("JT_Key_Ctrl_Shift_Alt")]
		SHIFTCTRLALT,
	}

	/// <summary>
	/// Members fall into three numbered ranges: 1 to 20, 5000 to 5027, and 6001 to 6014, the last
	/// reachable only through c-prefixed names. Any other integer cast to ControlType is legal but
	/// matches no member.
	/// </summary>
	[XmlType()]
	public enum ControlType
	{
		[Description("PROP_Value_LayerControl")]
		LayerControl = 1,
		[Description("PROP_Value_LineTypeControl")]
		LineTypeControl = 2,
		[Description("PROP_Value_OPTColorControl")]
		OPTColorControl = 3,
		[Description("PROP_Value_LineWeightControl")]
		LineWeightControl = 4,
		[Description("PROP_Value_RefblknameControl")]
		RefblknameControl = 5,
		[Description("PROP_Value_ViewportScaleControl")]
		ViewportScaleControl = 6,
		[Description("PROP_Value_ViewControl")]
		ViewControl = 7,
		[Description("PROP_Value_PlotStyleControl")]
		PlotStyleControl = 8,
		[Description("PROP_Value_UCSControl")]
		UCSControl = 9,
		[Description("PROP_Value_DimStyleControl")]
		DimStyleControl = 10,
		[Description("PROP_Value_UndoSkinnyButtonControl")]
		UndoSkinnyButtonControl = 11,
		[Description("PROP_Value_RedoSkinnyButtonControl")]
		RedoSkinnyButtonControl = 12,
		[Description("PROP_Value_TxtStyleControl")]
		TxtStyleControl = 13,
		[Description("PROP_Value_TblStyleControl")]
		TblStyleControl = 14,
		[Description("PROP_Value_NamedViewControl")]
		NamedViewControl = 15,
		[Description("PROP_Value_WorkspacesControl")]
		WorkspacesControl = 16,
		[Description("PROP_Value_MldStyleControl")]
		MldStyleControl = 17,
		[Description("PROP_Value_FindTextControl")]
		FindTextControl = 18,
		[Description("PROP_Value_ContentSearchControl")]
		ContentSearchControl = 19,
		/// <summary>
		/// CustomControl, at 20, ends the low range; nothing is declared between 21 and 4999.
		/// </summary>
		[Description("PROP_Value_CustomControl")]
		CustomControl = 20,

		// vsco controls
		[Description("PROP_Value__3DNavViewComboCtrl")]
		_3DNavViewComboCtrl = 5000,
		[Description("PROP_Value__3DNavZoomSliderControl")]
		_3DNavZoomSliderControl = 5001,
		[Description("PROP_Value__3DNavStepSizeSliderControl")]
		_3DNavStepSizeSliderControl = 5002,
		[Description("PROP_Value__3DNavStepsPerSecSliderControl")]
		_3DNavStepsPerSecSliderControl = 5003,
		[Description("PROP_Value__3DNavPointTriplet1")]
		_3DNavPointTriplet1 = 5004,
		[Description("PROP_Value__3DNavPointTriplet2")]
		_3DNavPointTriplet2 = 5005,

		[Description("PROP_Value_LightSliderControl1")]
		LightSliderControl1 = 5006,
		[Description("PROP_Value_LightSliderControl2")]
		LightSliderControl2 = 5007,
		[Description("PROP_Value_LightSliderControl3")]
		LightSliderControl3 = 5008,
		[Description("PROP_Value_LightSliderControl4")]
		LightSliderControl4 = 5009,
		[Description("PROP_Value_LightSliderControl5")]
		LightSliderControl5 = 5010,
		[Description("PROP_Value_LightColorCorrectCtrl")]
		LightColorCorrectCtrl = 5011,
		[Description("PROP_Value_RenderStyleControl")]
		RenderStyleControl = 5012,

		[Description("PROP_Value_RenderProgressControl")]
		RenderProgressControl = 5013,
		[Description("PROP_Value_RenderImageQualityControl")]
		RenderImageQualityControl = 5014,
		[Description("PROP_Value_RenderOutputFileControl")]
		RenderOutputFileControl = 5015,
		[Description("PROP_Value_RenderOutputSizeControl")]
		RenderOutputSizeControl = 5016,

		[Description("PROP_Value_VSStylesComboControl")]
		VSStylesComboControl = 5017,
		[Description("PROP_Value_VSEdgeColorControl")]
		VSEdgeColorControl = 5018,
		[Description("PROP_Value_VSEdgeOverhangSliderControl")]
		VSEdgeOverhangSliderControl = 5019,
		[Description("PROP_Value_VSJitterEdgeSliderControl")]
		VSJitterEdgeSliderControl = 5020,
		[Description("PROP_Value_VSSilhouetteEdgeWidthSliderControl")]
		VSSilhouetteEdgeWidthSliderControl = 5021,
		[Description("PROP_Value_VSObscuredEdgeColorControl")]
		VSObscuredEdgeColorControl = 5022,
		[Description("PROP_Value_VSIntersectionEdgeColorControl")]
		VSIntersectionEdgeColorControl = 5023,

		[Description("PROP_Value_LayerStateComboControl")]
		LayerStateComboControl = 5024,
		[Description("PROP_Value_LayerLockTransparencySliderControl")]
		LayerLockTransparencySliderControl = 5025,
		[Description("PROP_Value_LayerFilterComboControl")]
		LayerFilterComboControl = 5026,

		[Description("PROP_Value_TextHeightComboControl")]
		TextHeightComboControl = 5027,

		// The names the editor's command list (k...) and dashboard panel preview (c...) use for these
		// controls; dashboard controls are those from BaseDashboard on.
		NotAControl = 0,
		/// <summary>
		/// BaseDashboard equals _3DNavViewComboCtrl, 5000, so a check such as value &gt;=
		/// BaseDashboard also takes in the 6001 to 6014 members.
		/// </summary>
		BaseDashboard = _3DNavViewComboCtrl,
		/// <summary>
		/// Each k name is an alias for a control declared above; for example, kLayer and
		/// LayerControl are both 1 and compare equal.
		/// </summary>
		kLayer = LayerControl,
		kLinetype = LineTypeControl,
		kColor = OPTColorControl,
		kLineweight = LineWeightControl,
		kBlockRef = RefblknameControl,
		kScale = ViewportScaleControl,
		kView = ViewControl,
		kPlotStyle = PlotStyleControl,
		kUcs = UCSControl,
		kDimStyle = DimStyleControl,
		kUndo = UndoSkinnyButtonControl,
		kRedo = RedoSkinnyButtonControl,
		kTextStyle = TxtStyleControl,
		kTableStyle = TblStyleControl,
		kNamedView = NamedViewControl,
		kWorkspaces = WorkspacesControl,
		kMldStyle = MldStyleControl,
		kFindText = FindTextControl,
		kContentSearch = ContentSearchControl,
		kCustomControl = CustomControl,
		kNav3DViewCombo = _3DNavViewComboCtrl,
		/// <summary>
		/// kNav3DLensLength shares 5001 with _3DNavZoomSliderControl, so the two names are
		/// interchangeable.
		/// </summary>
		kNav3DLensLength = _3DNavZoomSliderControl,
		kNav3DStepSize = _3DNavStepSizeSliderControl,
		kNav3DStepsPerSec = _3DNavStepsPerSecSliderControl,
		kNav3DPointTriplet1 = _3DNavPointTriplet1,
		kNav3DPointTriplet2 = _3DNavPointTriplet2,
		kLightsDate = LightSliderControl1,
		kLightsTime = LightSliderControl2,
		kLightsBrightness = LightSliderControl3,
		kLightsContrast = LightSliderControl4,
		kLightsMidTones = LightSliderControl5,
		kLightColorCorrectMode = LightColorCorrectCtrl,
		kRenderStyle = RenderStyleControl,
		kRenderProgress = RenderProgressControl,
		kRenderQuality = RenderImageQualityControl,
		kRenderOutputFile = RenderOutputFileControl,
		kOutputSize = RenderOutputSizeControl,
		kVisualStyleCombo = VSStylesComboControl,
		kVisualStyleEdgeColor = VSEdgeColorControl,
		kVisualStyleEdgeOverhang = VSEdgeOverhangSliderControl,
		kVisualStyleEdgeJitter = VSJitterEdgeSliderControl,
		kVisualStyleSilhouetteEdges = VSSilhouetteEdgeWidthSliderControl,
		kVisualStyleObscuredEdgeColor = VSObscuredEdgeColorControl,
		kVisualStyleIntersectionEdgeColor = VSIntersectionEdgeColorControl,
		kLayerStateCombo = LayerStateComboControl,
		kLayerLockTransparency = LayerLockTransparencySliderControl,
		kLayerFilterCombo = LayerFilterComboControl,
		kTextHeightCombo = TextHeightComboControl,
		c3DNavViewCombo = _3DNavViewComboCtrl,
		c3DNavZoomSlider = _3DNavZoomSliderControl,
		c3DNavStepSizeSlider = _3DNavStepSizeSliderControl,
		c3DNavStepsPerSecSlider = _3DNavStepsPerSecSliderControl,
		c3DNavPointTriplet1 = _3DNavPointTriplet1,
		c3DNavPointTriplet2 = _3DNavPointTriplet2,
		cLightSlider1 = LightSliderControl1,
		cLightSlider2 = LightSliderControl2,
		cLightSlider3 = LightSliderControl3,
		cLightSlider4 = LightSliderControl4,
		cLightSlider5 = LightSliderControl5,
		/// <summary>
		/// cLightCombo1 reuses LightColorCorrectCtrl (5011), while cLightCombo2 further down gets
		/// its own value, 6003.
		/// </summary>
		cLightCombo1 = LightColorCorrectCtrl,
		cRenderCombo1 = RenderStyleControl,
		cRenderProgress = RenderProgressControl,
		cRenderImageQuality = RenderImageQualityControl,
		cRenderOutputFile = RenderOutputFileControl,
		cVSEdgeOverhang = VSEdgeOverhangSliderControl,
		cVSJitterEdges = VSJitterEdgeSliderControl,
		/// <summary>
		/// cLayerCombo equals LayerControl, 1, so it is also the same value as kLayer.
		/// </summary>
		cLayerCombo = LayerControl,
		cLWCombo = LineWeightControl,
		cLinetypeCombo = LineTypeControl,
		cDimStyleCombo = DimStyleControl,
		cTextStyleCombo = TxtStyleControl,
		cTableStyleCombo = TblStyleControl,
		cMultileaderStyleCombo = MldStyleControl,
		cNamedViewCombo = NamedViewControl,
		cPlotStyleCombo = PlotStyleControl,
		cUCSCombo = UCSControl,
		cUndoSkinnyButton = UndoSkinnyButtonControl,
		cRedoSkinnyButton = RedoSkinnyButtonControl,
		cViewportScaleCombo = ViewportScaleControl,
		cWorkspaceCombo = WorkspacesControl,
		cLayerTransparencySlider = LayerLockTransparencySliderControl,
		/// <summary>
		/// From here the c names take new values, 6001 to 6014, with no Description and no matching
		/// k or long-form name.
		/// </summary>
		cLayerCurrentCombo = 6001,
		cPlotStyleCombo1 = 6002,
		cLightCombo2 = 6003,
		cRenderCombo2 = 6004,
		cRenderCombo3 = 6005,
		cVSShadowType = 6006,
		cVSFaceColorMode = 6007,
		cVSEdgeMode = 6008,
		cVSBackgroundType = 6009,
		cAppearanceCombo = 6010,
		cAppearanceCombo1 = 6011,
		cAppearanceCombo2 = 6012,
		cAppearanceCombo3 = 6013,
		cAppearanceLight3 = 6014,

	}

	/// <summary>
	/// Values are implicit (ApplicationOnly 0, AllOff 1, AllOn 2, DrawingStatusBarOnly 3), so the
	/// default is ApplicationOnly rather than AllOff.
	/// </summary>
	[XmlType()]
	public enum ApplicationAndDrawingStatusBarsToggle
	{
		[Description("PROP_Value_ApplicationOnly")]
		ApplicationOnly,
		[Description("PROP_Value_AllOff")]
		AllOff,
		[Description("PROP_Value_AllOn")]
		AllOn,
		[Description("PROP_Value_DrawingStatusBarOnly")]
		DrawingStatusBarOnly
	}

	/// <summary>
	/// Full is 0 and so the default; Merged is 1.
	/// </summary>
	[System.Xml.Serialization.XmlTypeAttribute()]
	public enum ContextualTabDisplayType
	{
		[System.ComponentModel.Description("PROP_Value_Full")]
		Full,
		[System.ComponentModel.Description("PROP_Value_Merged")]
		Merged,
	}
}
