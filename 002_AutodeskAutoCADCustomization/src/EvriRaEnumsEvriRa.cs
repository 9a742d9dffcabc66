/*
 * Declares internal enums, visible only inside this assembly, for modification kinds, toolbar
 * element kinds and ribbon item and image sizes.
 */
namespace Autodesk.AutoCAD.Customization
{
   //Types of modifications.
   internal enum MODIFICATIONACTION
   {
      Unknown   = 0,
      Remove    = 1,
      Add       = 2,
      Modify    = 3
   }

  //Toolbar Tools
  internal enum ToolbarToolType
  {
    kToolbar = 0,
    kToolbarButton = 1,
    kToolbarFlyout = 2,
    kToolbarControl = 3,
    kToolbarSeparator = 4
  }

  [System.Xml.Serialization.XmlType]
  internal enum RibbonItemSize
  {
    [System.ComponentModel.Description("PROP_Value_Standard")]
    Standard = 1,

    [System.ComponentModel.Description("PROP_Value_Medium")]
    Medium = 2,
    
    [System.ComponentModel.Description("PROP_Value_Large")]
    Large = 3
  }

  /// <summary>
  /// Skips 2, so Standard (1) and Large (3) match the numbers of RibbonItemSize, which also has
  /// Medium = 2.
  /// </summary>
  internal enum RibbonImageSize 
  {
   [System.ComponentModel.Description("PROP_Value_None")]
    None = 0,
    [System.ComponentModel.Description("PROP_Value_Standard")]    
    Standard = 1,    
    [System.ComponentModel.Description("PROP_Value_Large")]
    Large = 3
  }
}
