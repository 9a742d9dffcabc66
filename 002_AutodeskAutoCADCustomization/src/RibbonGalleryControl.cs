using System;
using System.Windows.Threading;

namespace Autodesk.AutoCAD.Customization
{
  /// <summary>
  /// <para>Class representing RibbonGallery controls.</para>
  /// </summary>
  public class RibbonGalleryControl : RibbonControl, IImageContainer
  {
    /// <summary>
    /// With no assignment, the display mode is the enum's default (zero) value.
    /// </summary>
    private GalleryDisplayMode mDisplayMode;

    internal RibbonGalleryControl() : base(null)
    {
    }

    public RibbonGalleryControl(CustomizationElement parent) : base(parent)
    {
    }

    /// <summary>
    /// <para>Specifies the layout mode of the gallery.</para>
    /// </summary>
    public GalleryDisplayMode DisplayMode
    {
      get
      {
        return mDisplayMode;
      }

      set
      {
        // Assigning the current mode records no revision.
        if (DisplayMode != value)
        {
          mDisplayMode = value;
          UpdateRevision();
        }
      }
    }

    private void CopyProperties(RibbonItem source)
    {
      // Sources that are not galleries leave DisplayMode unchanged. RibbonControl's own copy still
      // runs through base.CopyFrom.
      RibbonGalleryControl item = source as RibbonGalleryControl;
      if (item == null)
        return;

      DisplayMode = item.DisplayMode;
    }

    /// <summary>
    /// <para>Method to copy properties from source ribbon item.</para>
    /// <param name="source">Ribbon item  with the information to copy.</param> 
    /// </summary>
    public override void CopyFrom(RibbonItem source)
    {
      // The order is base first, then the gallery mode, so widths, images and key tip are copied
      // before DisplayMode.
      base.CopyFrom(source);

      CopyProperties(source);
    }

    /// <summary>
    /// <para>Method to copy properties from source ribbon element.</para>
    /// <param name="element">Ribbon element  with the information to copy.</param> 
    /// </summary>
    public override void Replace(CustomizationElement element)
    {
      base.Replace(element);

      RibbonGalleryControl item = element as RibbonGalleryControl;
      if (item == null)
      {
        throw new InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));
      }

      CopyProperties(item);
    }

    /// <summary>
    /// <para>Method to populate the PropertyBag with element properties.</para>
    /// <param name="bag">The PropertyBag that will be filled with  element properties.</param> 
    /// </summary>
    public override void FillPropertyBag(IPropertyBag bag)
    {
      // The gallery adds DisplayMode after every RibbonControl property.
      base.FillPropertyBag(bag);

      bag.AddProperty(this, "DisplayMode", LocalAPIResources.GetString("PROP_Name_DisplayMode"), typeof(GalleryDisplayMode),
        Util.PROP_CAT_Appearance, LocalAPIResources.GetString("PROP_DESC_DisplayMode"), DisplayMode, "",
        PropertyConverters.GalleryDisplayModeConverter);
    }
  }
}
