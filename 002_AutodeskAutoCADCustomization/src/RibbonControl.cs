using System;

namespace Autodesk.AutoCAD.Customization
{
  /// <summary>
  /// <para>Class representing a general RibbonControl.</para>
  /// </summary>
  public class RibbonControl : RibbonControlBase, IImageContainer
  {
    /// <summary>
    /// Backing delegate for ImageUpdated. Subscribing goes through the locked add and remove
    /// accessors.
    /// </summary>
    private event ImageUpdatedEventHandler ImageUpdatedHandlers;
    private string msSmallImage;
    private string msLargeImage;
    private string msKeyTip;

    #region SmallImage/LargeImage Synchronization

    /// <summary>
    /// Event to notify containers that this container image has been updated.
    /// </summary>
    public event ImageUpdatedEventHandler ImageUpdated
    {
      add
      {
        lock (this)
        {
          ImageUpdatedHandlers += value;
        }
      }
      remove
      {
        lock (this)
        {
          ImageUpdatedHandlers -= value;
        }
      }
    }

    #endregion  // End SmallImage/LargeImage Synchronization

    /// <summary>
    /// NaN means no width limit has been set. Comparisons with NaN are false, so each limit is
    /// checked against the other only once the other has a number.
    /// </summary>
    private double mfMinWidth = Double.NaN;
    private double mfMaxWidth = Double.NaN;

    internal RibbonControl() : base(null)
    {
    }

    public RibbonControl(CustomizationElement parent) : base(parent)
    {
    }

    /// <summary>
    /// <para>Gets or sets the minimum width (in pixels) of the RibbonControl.</para>
    /// </summary>
    public double MinWidth
    {
      get
      {
        return mfMinWidth;
      }

      set
      {
        // Nothing is stored unless the value differs from the current one, so repeating a value
        // records no revision.
        if (MinWidth != value)
        {

          // Once MaxWidth is set, a larger MinWidth is rejected. With MaxWidth 200, MinWidth 300
          // is ignored and the old value stays.
          if (!Double.IsNaN(MaxWidth))
          {
            if (value > MaxWidth)
            {
              return;
            }
          }

          // Accepted widths run from 50 to 1000 inclusive, and anything outside that is ignored
          // without an error. For example, 40 and 1200 are dropped, while 50 and 1000 are stored.
          if (value < 50.0 || value > 1000.0)
          {
            return;
          }

          if (!Double.IsNaN(MaxWidth))
          {
            if (value > MaxWidth)
            {
              return;
            }
          }

          mfMinWidth = value;
          UpdateRevision();
        }
      }
    }

    /// <summary>
    /// <para>Gets or sets the maximum width (in pixels) of the RibbonControl.</para>
    /// </summary>
    public double MaxWidth
    {
      get
      {
        return mfMaxWidth;
      }

      set
      {
        if (MaxWidth != value)
        {
          if (value < 50.0 || value > 1000.0)
          {
            return;
          }

          // Once MinWidth is set, a MaxWidth below it is rejected. With MinWidth 120, MaxWidth 100
          // is ignored.
          if (!Double.IsNaN(MinWidth))
          {
            if (value < MinWidth)
            {
              return;
            }
          }

          mfMaxWidth = value;
          UpdateRevision();
        }
      }
    }

    /// <summary>
    /// <para> Gets or set the name of the image that is displayed in the button.</para>
    /// </summary>
    public string LargeImage
    {
      get
      {
        return msLargeImage;
      }

      set
      {
        // Unlike KeyTip and the width properties, there is no equality check. Every assignment
        // records a revision and raises ImageUpdated, even when the name is the same.
        string oldImage = msLargeImage;

        msLargeImage = value;
        UpdateRevision();

        // Fire ImageUpdated Event to notify containers
        FireImageUpdated(oldImage, value);
      }
    }

    /// <summary>
    /// <para> Gets or sets the name of the image that is displayed in the context menu.</para>
    /// </summary>
    public string SmallImage
    {
      get
      {
        return msSmallImage;
      }

      set
      {
        // The previous name is captured first so handlers can tell which image was replaced.
        string oldImage = msSmallImage;

        msSmallImage = value;
        UpdateRevision();

        // Fire ImageUpdated Event to notify containers
        FireImageUpdated(oldImage, value);
      }
    }

    /// <summary>
    /// <para> Gets or sets the key tip for a RibbonControl. Key tips allows you to access a command
    /// using the keyboard instead of the mouse. If empty the key tip is created automatically.   </para>
    /// </summary>
    public string KeyTip
    {
      get
      {
        return msKeyTip;
      }

      set
      {
        if (KeyTip != value)
        {
          // Key tips longer than three characters are silently dropped; null and empty are stored.
          if (value != null && value.Length > 3)
          {
            return;
          }
          else
          {
            msKeyTip = value;
            UpdateRevision();
          }
        }
      }
    }

    private void CopyProperties(RibbonItem source)
    {
      RibbonControl item = source as RibbonControl;
      if (item == null)
        return;

      // MinWidth is copied before MaxWidth, and each is checked against this item's current other
      // limit. If this item's MaxWidth is below the source's MinWidth, the MinWidth copy is
      // rejected.
      MinWidth = item.MinWidth;
      MaxWidth = item.MaxWidth;

      // Both image setters always fire ImageUpdated while copying, even when the names already
      // match.
      SmallImage = item.SmallImage;
      LargeImage = item.LargeImage;

      KeyTip = item.KeyTip;
    }

    /// <summary>
    /// <para>Copies properties from provided source containter.</para>
    /// <param name="source">The source item to be copied.</param> 
    /// </summary>
    public override void CopyFrom(RibbonItem source)
    {
      base.CopyFrom(source);

      CopyProperties(source);
    }

    /// <summary>
    /// <para>Copies properties from provided source element.</para>
    /// <param name="element">The source element to be copied.</param> 
    /// </summary>
    public override void Replace(CustomizationElement element)
    {
      // Base values are replaced before the type check, so they remain replaced if
      // InvalidCastException is thrown.
      base.Replace(element);

      RibbonControl item = element as RibbonControl;
      if (item == null)
      {
        throw new InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));
      }

      CopyProperties(item);
    }

    /// <summary>
    /// <para>Method to populate the PropertyBag with ribbon panel properties.</para>
    /// <param name="bag">The PropertyBag that will be filled with  element properties.</param> 
    /// </summary>
    public override void FillPropertyBag(IPropertyBag bag)
    {
      base.FillPropertyBag(bag);

      // Id and Text are listed read-only for controls, so they cannot be edited in the property
      // editor.
      bag.AddProperty(this, "Id", LocalAPIResources.GetString("PROP_Name_Id"), typeof(string),
          Util.PROP_CAT_Advanced, LocalAPIResources.GetString("PROP_DESC_Id"), Id, true);

      bag.AddProperty(this, "Text", LocalAPIResources.GetString("PROP_Name"), typeof(string),
          Util.PROP_CAT_Display_Name, LocalAPIResources.GetString("PROP_DESC_Name"), Text, true);

      bag.AddProperty(this, "MinWidth", LocalAPIResources.GetString("PROP_Name_MinWidth"), typeof(double),
          Util.PROP_CAT_Display, LocalAPIResources.GetString("PROP_Description_MinWidth"), MinWidth);

      bag.AddProperty(this, "MaxWidth", LocalAPIResources.GetString("PROP_Name_MaxWidth"), typeof(double),
          Util.PROP_CAT_Display, LocalAPIResources.GetString("PROP_Description_MaxWidth"), MaxWidth);

      bag.AddProperty(this, "KeyTip", LocalAPIResources.GetString("PROP_Name_KeyTip"), typeof(string),
        Util.PROP_CAT_Access, LocalAPIResources.GetString("PROP_Description_KeyTip"), KeyTip);

      bag.AddProperty(this, "SmallImage",
          LocalAPIResources.GetString("PROP_Name_Small_image"), typeof(string),
          LocalAPIResources.GetString("PROP_Category_Small_image"),
          LocalAPIResources.GetString("PROP_Description_Small_image"),
          SmallImage, "Autodesk.AutoCAD.Customization.ImageFileNameEditor", PropertyConverters.NOCONVERTER, "Autodesk.AutoCAD.Customization.ImageFileNameValidator");

      bag.AddProperty(this, "LargeImage",
          LocalAPIResources.GetString("PROP_Name_Large_image"), typeof(string),
          LocalAPIResources.GetString("PROP_Category_Large_image"),
          LocalAPIResources.GetString("PROP_Description_Large_image"),
          LargeImage, "Autodesk.AutoCAD.Customization.ImageFileNameEditor", PropertyConverters.NOCONVERTER, "Autodesk.AutoCAD.Customization.ImageFileNameValidator");
    }

    #region SmallImage/LargeImage Synchronization

    /// <summary>
    /// Notify container the image has been updated
    /// </summary>
    /// <param name="oldImage">Existing image</param>
    /// <param name="newImage">Updated image</param>
    protected void FireImageUpdated(string oldImage, string newImage)
    {
      if (ImageUpdatedHandlers != null)
      {
        ImageUpdatedHandlers(this, new ImageUpdatedEventArgs(oldImage, newImage));
      }
    }
    #endregion  // End SmallImage/LargeImage Synchronization

  }
}
