namespace Autodesk.AutoCAD.Customization
{
  using System;

  /// <summary>
  /// <para>Class used for representing a Data Bound drop down. </para>
  /// </summary>
  public class RibbonDataBoundDropDown : RibbonItem, IImageContainer
  {
    /// <summary>
    /// Backing delegate for ImageUpdated. The public event below adds and removes handlers under a
    /// lock on this instance.
    /// </summary>
    private event ImageUpdatedEventHandler ImageUpdatedHandlers;
    private string msSmallImage;
    private string msLargeImage;
    private string msKeyTip;

    private RibbonSplitButtonListStyle mListStyle = RibbonSplitButtonListStyle.IconText;
    private RibbonButtonStyle mButtonStyle = RibbonButtonStyle.SmallWithoutText;

    /// <summary>
    /// <para>Default constructor.</para>    
    /// </summary>
    [Obsolete("This constructor is for internal use only and may not be available in a later release.")]
    public RibbonDataBoundDropDown()
      :
      base(null)
    {
      // Every data-bound drop-down gets the same fixed Id, so Id does not tell instances apart;
      // ElementID does.
      Id = "AcRibbonDataBoundDropDown";
    }

    /// <summary>
    /// <para>Constructor initializing the parent element.</para>    
    /// </summary>
    /// <param name="parent"> Parent of the object</param>    
    public RibbonDataBoundDropDown(CustomizationElement parent)
      :
      base(parent)
    {
      Id = "AcRibbonDataBoundDropDown";
    }

    /// <summary>
    /// <para>Specifies the button style.</para>
    /// </summary>
    public RibbonButtonStyle ButtonStyle
    {
      get
      {
        return mButtonStyle;
      }
      set
      {
        // Assigning the current value again does nothing, so an unchanged value never records a
        // revision.
        if (ButtonStyle != value)
        {
          mButtonStyle = value;
          UpdateRevision();
        }
      }
    }

    /// <summary>
    ///  <para>Specifies the type of button that appear in the menu portion of this split button.</para>
    /// </summary>
    public RibbonSplitButtonListStyle ListStyle
    {
      get
      {
        return mListStyle;
      }
      set
      {
        if (ListStyle != value)
        {
          mListStyle = value;
          UpdateRevision();
        }
      }
    }

    /// <summary>
    ///<para>Gets/sets the name of the image that is displayed in the context menu.</para>
    /// </summary>
    public string SmallImage
    {
      get
      {
        return msSmallImage;
      }
      set
      {
        // The old name is kept before it is overwritten so handlers get both names. The event
        // fires only on a real change, and only after the revision is recorded.
        if (msSmallImage != value)
        {
          string oldImage = msSmallImage;
          msSmallImage = value;
          UpdateRevision();

          // Fire ImageUpdated Event to notify containers
          FireImageUpdated(oldImage, value);
        }
      }
    }

    /// <summary>
    /// <para>Gets/sets the name of the image that is displayed in the button.</para>
    /// </summary>
    public string LargeImage
    {
      get
      {
        return msLargeImage;
      }
      set
      {
        if (msLargeImage != value)
        {
          string oldImage = msLargeImage;
          msLargeImage = value;
          UpdateRevision();

          // Fire ImageUpdated Event to notify containers
          FireImageUpdated(oldImage, value);
        }
      }
    }

    /// <summary>
    /// <para>Gets or sets the key tip for a RibbonDataBoundDropDown. Key tips allows you to access a command
    /// using the keyboard instead of the mouse. If empty the key tip is created automatically</para>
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
          // A key tip longer than three characters is dropped without an error, and the previous
          // key tip stays. Null and empty are accepted. For example, "AB" is stored and "ABCD" is
          // ignored.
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

    /// <summary>
    /// <para>Method to populate the PropertyBag with elemenrt properties.</para>
    /// <param name="bag">  PropertyBag that will be filled with element properties.</param>
    /// </summary>

    public override void FillPropertyBag(IPropertyBag bag)
    {
      // The UID description is the localized description format filled in with the localized
      // ribbon name.
      string item = LocalAPIResources.GetString("NAME_Ribbon");
      string description = string.Format(LocalAPIResources.GetString("PROP_Description_UID"), item);

      bag.AddProperty(this, "ElementID", LocalAPIResources.GetString("PROP_Name_UID"), typeof(string),
        Util.PROP_CAT_Advanced, description, ElementID, true);

      bag.AddProperty(this, "Text", LocalAPIResources.GetString("PROP_Name_Name"), typeof(string),
        Util.PROP_CAT_Display_Name, LocalAPIResources.GetString("PROP_Description_RibbonItem_Name"), Text);

      //ListStyle
      bag.AddProperty(this, "ListStyle", LocalAPIResources.GetString("PROP_Name_SplitButtonListStyle"), typeof(RibbonSplitButtonListStyle),
        Util.PROP_CAT_Appearance, LocalAPIResources.GetString("PROP_DESC_SplitButtonListStyle"), ListStyle, "",
        PropertyConverters.RibbonSplitButtonListStyleConverter);

      // Button Style
      bool bReadOnly = false;
      // ButtonStyle is read-only in the editor when the parent is a RibbonFoldPanel. With no
      // parent, or with any other parent, it can be edited.
      if (Parent != null)
      {
        if (Parent is RibbonFoldPanel)
          bReadOnly = true;
      }

      bag.AddProperty(this, "ButtonStyle", LocalAPIResources.GetString("PROP_Name_ButtonStyle"), typeof(RibbonButtonStyle),
        Util.PROP_CAT_Appearance, LocalAPIResources.GetString("PROP_DESC_ButtonStyle"), ButtonStyle, "",
        PropertyConverters.RibbonButtonStyleConverter, bReadOnly);

      bag.AddProperty(this, "KeyTip", LocalAPIResources.GetString("PROP_Name_KeyTip"), typeof(string),
    Util.PROP_CAT_Access, LocalAPIResources.GetString("PROP_Description_KeyTip"), KeyTip);

      // The editor and validator are given as type-name strings, so the property bag resolves them
      // by name when the image file names are edited.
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

    /// <summary>
    /// <para>Method to copy properties from another RibbonDataBoundDropDown.</para>
    /// <param name="source">RibbonDataBoundDropDown with the information to copy.</param>
    /// </summary>

    private void CopyProperties(RibbonItem source)
    {
      // A source of any other type is ignored, so CopyFrom with a plain RibbonItem copies only the
      // base values.
      RibbonDataBoundDropDown item = source as RibbonDataBoundDropDown;
      if (item == null)
        return;

      // Each value goes through its setter. Only changed values record a revision, image changes
      // raise ImageUpdated, and a source key tip is held to the same three-character rule.
      ListStyle = item.ListStyle;

      SmallImage = item.SmallImage;
      LargeImage = item.LargeImage;

      ButtonStyle = item.ButtonStyle;

      KeyTip = item.KeyTip;
    }

    /// <summary>
    /// <para>Method to copy properties from another RibbonDataBoundDropDown.</para>
    /// <param name="source">RibbonDataBoundDropDown with the information to copy.</param>
    /// </summary>
    public override void CopyFrom(RibbonItem source)
    {
      base.CopyFrom(source);

      CopyProperties(source);
    }

    /// <summary>
    /// <para>Method to replace content from another RibbonDataBoundDropDown.</para>
    /// <param name="element">RibbonDataBoundDropDown with the information to copy.</param>
    /// </summary>

    public override void Replace(CustomizationElement element)
    {
      // base.Replace runs before the type check. With a wrong type, the base values are already
      // replaced when InvalidCastException is thrown.
      base.Replace(element);

      RibbonDataBoundDropDown item = element as RibbonDataBoundDropDown;
      if (item == null)
      {
        throw new InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));
      }

      CopyProperties(item);
    }

    #region SmallImage/LargeImage Synchronization

    /// <summary>
    /// Event to notify containers this container image has been updated.
    /// </summary>
    public event ImageUpdatedEventHandler ImageUpdated
    {
      add
      {
        // Handlers are added and removed under a lock on this instance; raising the event takes no
        // lock.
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


    private void FireImageUpdated(string oldImage, string newImage)
    {
      if (ImageUpdatedHandlers != null)
      {
        // Handlers run synchronously on the thread that set the image, after the new name is
        // already stored.
        ImageUpdatedHandlers(this, new ImageUpdatedEventArgs(oldImage, newImage));
      }
    }
    #endregion  // End SmallImage/LargeImage Synchronization
  }
}
