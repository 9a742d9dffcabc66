/*
 * Declares the named value sets that the customization model keeps in its properties: file format
 * versions, ribbon, toolbar and dockable window layout choices, macro categories and property
 * converter kinds. Most enums carry XmlTypeAttribute for XML serialization, and XmlSerializer
 * writes an enum by its member name, so renaming a member changes the serialized text while
 * renumbering changes only the integer. Most members carry a DescriptionAttribute whose string
 * follows a PROP_Value_ naming scheme and can be read through System.ComponentModel reflection.
 * Several enums declare aliases that reuse another member's value, and several start at 1, which
 * leaves the default 0 unnamed.
 */
namespace Autodesk.AutoCAD.Customization
{
   using System;
   using System.Xml.Serialization;
   using System.ComponentModel;

   //DEFINE CUSTOMIZATION SPECIFIC TOKENS
   public enum Version
   {
   #region Version_Members
      /// <summary>
      /// Values rise by one per format year, from 0 for 2006 to 5 for 2011, so comparing the
      /// integers puts formats in year order.
      /// </summary>
      [DescriptionAttribute("PROP_Value_2006Format")]
      TwoThousandSix = 0,
      [DescriptionAttribute("PROP_Value_2007Format")]
      TwoThousandSeven = 1,
      [DescriptionAttribute("PROP_Value_2008Format")]
      TwoThousandEight = 2,
      [DescriptionAttribute("PROP_Value_2009Format")]
      TwoThousandNine = 3,
      [DescriptionAttribute("PROP_Value_2010Format")]
      TwoThousandTen = 4,
      [DescriptionAttribute("PROP_Value_2011Format")]
      TwoThousandEleven = 5,
      /// <summary>
      /// CurrentVersion and Unknown have no DescriptionAttribute, so a description lookup for them
      /// finds nothing; numerically they compare greater than every dated format, for example
      /// Unknown (7) &gt; TwoThousandEleven (5).
      /// </summary>
      CurrentVersion = 6,
      Unknown = 7 
   #endregion
   }

   [XmlTypeAttribute()]
   public enum MenuBarToggle
   {
   #region MenuBarToggle_Members
      /// <summary>
      /// The lowercase names off and on are the exact text XmlSerializer writes for these values.
      /// </summary>
      [DescriptionAttribute("PROP_Value_MenuBar_Off")]
      off = 0 ,
      [DescriptionAttribute("PROP_Value_MenuBar_On")]
      on = 1 
   #endregion
   }

   [XmlTypeAttribute()]
   public enum Orientation
   {
   #region Orientation_Members
      [DescriptionAttribute("PROP_Value_Horizontal")]
      Horizontal = 0,
      [DescriptionAttribute("PROP_Value_Vertical")]
      Vertical = 1 
   #endregion
   }

   [XmlTypeAttribute()]
   public enum QuickAccessToolbarOrientation
   {
   #region QuickAccessToolbarOrientation_Members
      /// <summary>
      /// Above is 0, so an unset field of this type reads as Above.
      /// </summary>
      [DescriptionAttribute("PROP_Value_Above")]
      Above = 0,
      [DescriptionAttribute("PROP_Value_Below")]
      Below = 1 
   #endregion
   }

   [XmlTypeAttribute()]
   public enum RibbonButtonStyle
   {
   #region RibbonButtonStyle_Members
      /// <summary>
      /// Numbering does not follow size: LargeWithoutText is 4, after the small styles, so a
      /// numeric range such as value &lt;= 1 does not select all large styles.
      /// </summary>
      [DescriptionAttribute("PROP_Value_LargeWithText")]
      LargeWithText = 0,
      [DescriptionAttribute("PROP_Value_LargeWithHorizontalText")]
      LargeWithHorizontalText = 1,
      [DescriptionAttribute("PROP_Value_SmallWithText")]
      SmallWithText = 2,
      [DescriptionAttribute("PROP_Value_SmallWithoutText")]
      SmallWithoutText = 3,
      [DescriptionAttribute("PROP_Value_LargeWithoutText")]
      LargeWithoutText = 4
   #endregion
   }
   
   [XmlTypeAttribute()]
   public enum RibbonAutoHideMode
   {
     /// <summary>
     /// Unlike its neighbours this enum has no description strings, so only the member names
     /// identify its values.
     /// </summary>
     None = 0,
     HidePanelBar = 1,
     HidePanel = 2,
     TruncatePanelBar = 3
   }

   [XmlTypeAttribute()]
   public enum RibbonFoldPanelItemSize
   {
   #region RibbonFoldPanelItemSize_Members
      /// <summary>
      /// Numbering starts at 1, so a field left at its default holds 0, which names no member here
      /// and fails Enum.IsDefined.
      /// </summary>
      [DescriptionAttribute("PROP_Value_Small")]
      Small = 1,
      [DescriptionAttribute("PROP_Value_Medium")]
      Medium = 2,
      [DescriptionAttribute("PROP_Value_Large")]
      Large = 3 
   #endregion
   }
   
   [XmlTypeAttribute()]
   public enum RibbonFoldPanelResizeStyle
   {
   #region RibbonFoldPanelResizeStyle_Members
      [DescriptionAttribute("PROP_Value_RibbonFoldPanelResizeStyle_None")]
      None = 0,
      [DescriptionAttribute("PROP_Value_RibbonFoldPanelResizeStyle_DoNotResize")]
      DoNotResize = 1 
   #endregion
   }

   [XmlTypeAttribute()]
   [FlagsAttribute()]
   public enum RibbonLockModes
   {
      /// <summary>
      /// Each lock is its own bit, so locks combine with |: LockDockedPanels | LockTabs is 1 + 4 =
      /// 5, and LockAll is 7, all three bits set. Test a single lock with (mode &amp; LockTabs) !=
      /// 0 rather than ==.
      /// </summary>
      None = 0,
      LockDockedPanels = 1,
      LockFloatingPanels = 2,
      LockTabs = 4,
      LockAll = 7
   }

   [XmlTypeAttribute()]
   public enum RibbonPanelOrient
   {
   #region RibbonPanelOrient_Members
      /// <summary>
      /// Starts at 1 like RibbonFoldPanelItemSize, so default(RibbonPanelOrient) is 0 and matches
      /// neither Docked nor Floating.
      /// </summary>
      [DescriptionAttribute("PROP_Value_Docked")]
      Docked = 1,
      [DescriptionAttribute("PROP_Value_Floating")]
      Floating = 2 
   #endregion
   }

   [XmlTypeAttribute()]
   public enum RibbonPanelResizeStyle
   {
   #region RibbonPanelResizeStyle_Members
      /// <summary>
      /// Default is 0, so an unset field reads as Default.
      /// </summary>
      [DescriptionAttribute("PROP_Value_RibbonPanelResizeStyle_Default")]
      Default = 0,
      [DescriptionAttribute("PROP_Value_RibbonPanelResizeStyle_NoCollapse")]
      NoCollapse = 1,
      [DescriptionAttribute("PROP_Value_RibbonPanelResizeStyle_CollapseLast")]
      CollapseLast = 2
   #endregion
   }

   [XmlTypeAttribute()]
   public enum RibbonRowPanelResizeStyle
   {
   #region RibbonRowPanelResizeStyle_Members
      /// <summary>
      /// These are sequential choices without FlagsAttribute, so OR-ing them collides:
      /// NeverHideText | NeverWrap is 1 | 2 = 3, which reads back as NeverShrink.
      /// </summary>
      [DescriptionAttribute("PROP_Value_RibbonRowPanelResizeStyle_None")]
      None = 0,
      [DescriptionAttribute("PROP_Value_RibbonRowPanelResizeStyle_NeverHideText")]
      NeverHideText = 1,
      [DescriptionAttribute("PROP_Value_RibbonRowPanelResizeStyle_NeverWrap")]
      NeverWrap = 2,
      [DescriptionAttribute("PROP_Value_RibbonRowPanelResizeStyle_NeverShrink")]
      NeverShrink = 3,
      [DescriptionAttribute("PROP_Value_RibbonRowPanelResizeStyle_DoNotResize")]
      DoNotResize = 4 
   #endregion
   }

   [XmlTypeAttribute()]
   public enum RibbonSeparatorStyle
   {
   #region RibbonSeparatorStyle_Members
      [DescriptionAttribute("PROP_Value_Line")]
      Line = 1,
      [DescriptionAttribute("PROP_Value_Spacer")]
      Spacer = 2 
   #endregion
   }

   [XmlTypeAttribute()]
   public enum RibbonSplitButtonBehavior
   {
   #region RibbonSplitButtonBehavior_Members
      /// <summary>
      /// Values run 1 to 5 with no member at 0.
      /// </summary>
      [DescriptionAttribute("PROP_Value_DropDownFollow")]
      DropDownFollow = 1,
      [DescriptionAttribute("PROP_Value_DropDownNoFollow")]
      DropDownNoFollow = 2,
      [DescriptionAttribute("PROP_Value_SplitFollow")]
      SplitFollow = 3,
      [DescriptionAttribute("PROP_Value_SplitNoFollow")]
      SplitNoFollow = 4,
      [DescriptionAttribute("PROP_Value_SplitFollowStaticText")]
      SplitFollowStaticText = 5 
   #endregion
   }

   [XmlTypeAttribute()]
   public enum RibbonSplitButtonListStyle
   {
   #region RibbonSplitButtonListStyle_Members
      [DescriptionAttribute("PROP_Value_Icon")]
      Icon = 1,
      [DescriptionAttribute("PROP_Value_IconText")]
      IconText = 2,
      [DescriptionAttribute("PROP_Value_Descriptive")]
      Descriptive = 3,
      /// <summary>
      /// Alias with value 2, the same as IconText, and without a description string; parsing either
      /// name gives the same value, but ToString of 2 may return either name.
      /// </summary>
      IconAndText = IconText
   #endregion
   }

   [XmlTypeAttribute()]
   public enum GalleryDisplayMode
   {
   #region GalleryDisplayMode_Members
      [DescriptionAttribute("PROP_Value_Window")]
      Window = 0,
      [DescriptionAttribute("PROP_Value_ComboBox")]
      ComboBox = 1,
      [DescriptionAttribute("PROP_Value_LargeButton")]
      LargeButton = 2,
      [DescriptionAttribute("PROP_Value_StandardButton")]
      StandardButton = 3 
   #endregion
   }

   [XmlTypeAttribute()]
   public enum TabWorkspaceBehavior
   {
   #region TabWorkspaceBehavior_Members
      /// <summary>
      /// Three exclusive choices from 0 to 2; AddTabOnly is 0, so an unset field reads as
      /// AddTabOnly.
      /// </summary>
      [DescriptionAttribute("PROP_Value_AddTabOnly")]
      AddTabOnly = 0,
      [DescriptionAttribute("PROP_Value_MergeTabOnly")]
      MergeTabOnly = 1,
      [DescriptionAttribute("PROP_Value_MergeOrAddTab")]
      MergeOrAddTab = 2 
   #endregion
   }

   [XmlTypeAttribute()]
   public enum ToolbarOrient
   {
   #region ToolbarOrient_Members
      /// <summary>
      /// Uses the same numbers 1 to 5 and the same description strings as the first five
      /// DockableWindowOrient members, but the types are distinct, so moving a value between them
      /// needs a cast through the integer.
      /// </summary>
      [DescriptionAttribute("PROP_Value_Floating")]
      floating = 1,
      [DescriptionAttribute("PROP_Value_Top")]
      top = 2,
      [DescriptionAttribute("PROP_Value_Bottom")]
      bottom = 3,
      [DescriptionAttribute("PROP_Value_Left")]
      left = 4,
      [DescriptionAttribute("PROP_Value_Right")]
      right = 5 
   #endregion
   }

   [XmlTypeAttribute()]
   public enum ToolbarVisible
   {
   #region ToolbarVisible_Members
      [DescriptionAttribute("PROP_Value_Hide")]
      hide = 0,
      [DescriptionAttribute("PROP_Value_Show")]
      show = 1,
      /// <summary>
      /// The capitalized aliases share values 0 and 1 with hide and show, so Enum.Parse accepts
      /// either spelling, while ToString of 0 or 1 may return either name.
      /// </summary>
      Hide = hide,
      Show = show
   #endregion
   }

   [XmlTypeAttribute()]
   public enum DockableWindowOrient
   {
   #region DockableWindowOrient_Members
      /// <summary>
      /// Adds ignore = 6 after the five positions it shares with ToolbarOrient.
      /// </summary>
      [DescriptionAttribute("PROP_Value_Floating")]
      floating = 1,
      [DescriptionAttribute("PROP_Value_Top")]
      top = 2,
      [DescriptionAttribute("PROP_Value_Bottom")]
      bottom = 3,
      [DescriptionAttribute("PROP_Value_Left")]
      left = 4,
      [DescriptionAttribute("PROP_Value_Right")]
      right = 5,
      [DescriptionAttribute("PROP_Value_Ignore")]
      ignore = 6 
   #endregion
   }

   [XmlTypeAttribute()]
   public enum DockedFloatingIgnoreToggle
   {
   #region DockedFloatingIgnoreToggle_Members
      /// <summary>
      /// Here ignore is 2, while DockableWindowOrient uses 6 and OnOffIgnoreToggle uses 3, so a
      /// test for ignore must use the member of the matching enum, not a shared number.
      /// </summary>
      [DescriptionAttribute("PROP_Value_Docked")]
      docked = 0,
      [DescriptionAttribute("PROP_Value_Floating")]
      floating = 1,
      [DescriptionAttribute("PROP_Value_Ignore")]
      ignore = 2 
   #endregion
   }

   [XmlTypeAttribute()]
   public enum ModelLayoutIgnoreToggle
   {
   #region ModelLayoutIgnoreToggle_Members
      /// <summary>
      /// Model and Layout are capitalized while ignore is lowercase; serialized names follow these
      /// spellings exactly.
      /// </summary>
      [DescriptionAttribute("PROP_Value_Model")]
      Model = 0,
      [DescriptionAttribute("PROP_Value_Layout")]
      Layout = 1,
      [DescriptionAttribute("PROP_Value_Ignore")]
      ignore = 2 
   #endregion
   }

   [XmlTypeAttribute()]
   public enum OnOffIgnoreToggle
   {
   #region OnOffIgnoreToggle_Members
      /// <summary>
      /// on is 1 and off is 2, unlike MenuBarToggle where off is 0 and on is 1, so casting an
      /// integer from one of these enums to the other changes the meaning; 0 names no member here.
      /// </summary>
      [DescriptionAttribute("PROP_Value_On")]
      on = 1,
      [DescriptionAttribute("PROP_Value_Off")]
      off = 2,
      [DescriptionAttribute("PROP_Value_Ignore")]
      ignore = 3
   #endregion
   }

   [XmlTypeAttribute()]
   public enum YesNoIgnoreToggle
   {
   #region YesNoIgnoreToggle_Members
      [DescriptionAttribute("PROP_Value_No")]
      no = 0,
      [DescriptionAttribute("PROP_Value_Yes")]
      yes = 1,
      [DescriptionAttribute("PROP_Value_Ignore")]
      ignore = 2,
      /// <summary>
      /// Alias for yes with value 1, without a description string.
      /// </summary>
      yntYes = yes
      #endregion
   }
   
   [XmlTypeAttribute()]
   public enum MacroType
   {
      /// <summary>
      /// Members 0 to 13 carry description strings, and the members from 100 up carry none; the
      /// unused gap from 14 to 99 means a test such as value &gt;= 100 separates the second group.
      /// </summary>
      [DescriptionAttribute("PROP_Value_Any")]
      Any = 0,
      [DescriptionAttribute("PROP_Value_File")]
      File = 1,
      [DescriptionAttribute("PROP_Value_Edit")]
      Edit = 2,
      [DescriptionAttribute("PROP_Value_View")]
      View = 3,
      [DescriptionAttribute("PROP_Value_Insert")]
      Insert = 4,
      [DescriptionAttribute("PROP_Value_Format")]
      Format = 5,
      [DescriptionAttribute("PROP_Value_Tools")]
      Tools = 6,
      [DescriptionAttribute("PROP_Value_Draw")]
      Draw = 7,
      [DescriptionAttribute("PROP_Value_Dimension")]
      Dimension = 8,
      [DescriptionAttribute("PROP_Value_Modify")]
      Modify = 9,
      [DescriptionAttribute("PROP_Value_Window")]
      Window = 10,
      [DescriptionAttribute("PROP_Value_Help")]
      Help = 11,
      [DescriptionAttribute("PROP_Value_Overrides")]
      Overrides = 12,
      [DescriptionAttribute("PROP_Value_Legacy")]
      Legacy = 13,
      // The kinds the editor's command list filters by.
      AnyMacro = Any,
      /// <summary>
      /// MenuBarMenu is 13 like Legacy, and AnyMacro is 0 like Any, so a switch cannot have
      /// separate cases for an alias and its target, because the compiler rejects duplicate case
      /// labels.
      /// </summary>
      MenuBarMenu = Legacy,
      /// <summary>
      /// Values run consecutively from 100 to 109.
      /// </summary>
      BuiltIn = 100,
      Enterprise = 101,
      CustomCui = 102,
      CoreFlyout = 103,
      EntFlyout = 104,
      CustomFlyout = 105,
      CoreToolbar = 106,
      EntToolbar = 107,
      CustomToolbar = 108,
      PartialFileMacro = 109
   }

 

 
   /// <summary>
   /// Passed as the converter argument of the IPropertyBag.AddProperty overloads. Values 0 to 30
   /// are consecutive, and NOCONVERTER is the ordinary member 28 rather than 0, so
   /// default(PropertyConverters) is ButtonStyleConverter, not NOCONVERTER.
   /// </summary>
   public enum PropertyConverters
   {
      ButtonStyleConverter = 0,
      ControlConverter = 1,
      DefaultGroupConverter = 2,
      EnumDescConverter = 3,
      EnumDescConverterESWOrientLeftRight = 4,
      EnumDescConverterKnownControlType = 5,
      EnumDescConverterToolbarControlType = 6,
      FlyoutStyleConverter = 7,
      GalleryControlItemSizeConverter = 8,
      GalleryControlModeConverter = 9,
      LocalizedBooleanConverter = 10,
      NumberErrorReflector = 11,
      OrientationConverter = 12,
      RibbonPanelOrientConverter = 13,
      RibbonPanelResizeStyleConverter = 14,
      RibbonFoldPanelResizeStyleConverter = 15,
      RibbonFoldPanelItemSizeConverter = 16,
      RibbonRowPanelResizeStyleConverter = 17,
      RibbonSeparatorStyleConverter = 18,
      SizeConverter = 19,
      StringCollectionConverter = 20,
      VisibilityConverter = 21,
      YesNoIgnoreToggleConverter = 22,
      RibbonSplitButtonListStyleConverter = 23,
      RibbonImageSizeConverter = 24,
      RibbonSplitButtonBehaviorConverter = 25,
      RibbonButtonStyleConverter = 26,
      GalleryDisplayModeConverter = 27,
      NOCONVERTER = 28,
      DockedOrientationConverter = 29,
      DockableOrientationConverter = 30,
      /// <summary>
      /// Alias with value 22, the same as YesNoIgnoreToggleConverter.
      /// </summary>
      YesNoIgnoreConverter = YesNoIgnoreToggleConverter
   }
   
   //This is to change the shortcutkeychanged to reflect not only 
   //a change in key on a shortcut (i.e. shortcut menu), but also to change
   //in the name of the shortcut in cases like html help shortcuts
   //that can be enabled, disabled, or changed by the appload plugin infrastructure.
   public enum ShortcutKeyChangeAction
   {
      /// <summary>
      /// ChangeShortcutName and ChangeShortcutKey below are aliases for 0 and 1.
      /// </summary>
      NameChanged = 0,
      KeyChanged = 1,
      ChangeShortcutName = NameChanged,
      ChangeShortcutKey = KeyChanged
   }

   //Used for the overrides for whether a given key is up or down according to implicit overrides
   //in the UI based on whether the last keyup or keydown event was on the dominant key or not.
   public enum OverrideKeyState
   {
      /// <summary>
      /// Down is 0, so an unset OverrideKeyState field reads as Down.
      /// </summary>
      Down = 0,
      Up = 1
   }

   public enum PanelPosition
   {
      /// <summary>
      /// Default names the same value as Upper (0), and kLower repeats Lower (1), so
      /// default(PanelPosition) is Upper.
      /// </summary>
      Upper = 0,
      Lower = 1,
      Default = Upper,
      kLower = Lower
   }
}
