using System;
namespace Autodesk.AutoCAD.Customization
{
  /// <summary>
  /// Class used for representing a Ribbon Separator.
  /// Note that RibbonSeparators appear either horizontally or vertically according to panel's orientation.
  /// </summary>
  public class RibbonSeparator : RibbonItem
  {
    /// <summary>
    /// A new separator draws as a line until SeparatorStyle is changed.
    /// </summary>
    private RibbonSeparatorStyle mSeparatorStyle = RibbonSeparatorStyle.Line;

    internal RibbonSeparator() : base(null)
    {
      Id = "AcRibbonSeparator";
    }

    /// <summary>
    /// Constructor initializing the parent element
    /// </summary>
    /// <param name="parent">Parent of the object </param>
    public RibbonSeparator(CustomizationElement parent) : base(parent)
    {
      Id = "AcRibbonSeparator";
    }

    /// <summary>
    /// Specifies the style of ribbon item. 
    /// </summary>
    public RibbonSeparatorStyle SeparatorStyle
    {
      get { return mSeparatorStyle; }
      set
      {
        if (SeparatorStyle != value)
        {
          mSeparatorStyle = value;
          UpdateRevision();
        }
      }
    }

    /// <summary>
    /// Method to populate the PropertyBag with element properties.
    /// </summary>
    /// <param name="bag">  PropertyBag that will be filled with element properties.</param>
    public override void FillPropertyBag(IPropertyBag bag)
    {
      // Base properties are added first, so SeparatorStyle comes after them in the bag.
      base.FillPropertyBag(bag);

      bag.AddProperty(this, "SeparatorStyle", LocalAPIResources.GetString("PROP_Name_Separator"), typeof(RibbonSeparatorStyle),
          Util.PROP_CAT_Appearance, LocalAPIResources.GetString("PROP_Description_Separator"), SeparatorStyle, "",
          PropertyConverters.RibbonSeparatorStyleConverter);
    }

    /// <summary>
    /// Method to copy properties from another RibbonSeparator.
    /// </summary>
    /// <param name="source">RibbonSeparator with copied information</param> 

    private void CopyProperties(RibbonItem source)
    {
      // Only another RibbonSeparator supplies a style; any other source leaves the style as it is.
      RibbonSeparator item = source as RibbonSeparator;
      if (item == null)
        return;

      SeparatorStyle = item.SeparatorStyle;
    }

    /// <summary>
    /// Method to copy properties from another RibbonSeperator.
    /// </summary>
    /// <param name="source">RibbonSeparator with copied information</param> 

    public override void CopyFrom(RibbonItem source)
    {
      base.CopyFrom(source);

      CopyProperties(source);
    }

    /// <summary>
    /// Method to replace data from the specified CustomizationElement.
    /// </summary>
    /// <param name="element">CustomizationElement containing information to replace</param>

    public override void Replace(CustomizationElement element)
    {
      // Base values are replaced before the type check, so they stay replaced even when
      // InvalidCastException is thrown.
      base.Replace(element);

      RibbonSeparator item = element as RibbonSeparator;
      if (item == null)
      {
        throw new InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));
      }

      // Copying goes through the SeparatorStyle setter, so a revision is recorded only when the
      // style differs.
      CopyProperties(item);
    }
  }
}
