using System;
using Autodesk.AutoCAD.Settings;
using System.Collections.ObjectModel;

namespace Autodesk.AutoCAD.Customization
{

  /// <summary>
  /// <para>Class representing ribbon panel information for workspace.</para>
  /// </summary>
  public class WSRibbonPanelSourceReference : CustomizationElement
  {
    private int mX, mY;
    private string msPanelId;
    private bool mbIsVisibleInTab = true;
    private RibbonPanelOrient mOrientation = RibbonPanelOrient.Docked;
    /// <summary>
    /// Zero stands for a docked panel or a group that was not specified; the setter for Orientation
    /// assigns a fresh group when floating.
    /// </summary>
    private int mnFloatingGroup;//"0" or not specified.
    private int mnFloatingOrder;//"0" or not specified
    private Orientation mnFloatingOrientation = Autodesk.AutoCAD.Customization.Orientation.Vertical;
    /// <summary>
    /// Panels start with resize order 100 unless one is read or set.
    /// </summary>
    private int mPanelResizeOrder = 100;
    /// <summary>
    /// Default constructor.
    /// </summary>
    public WSRibbonPanelSourceReference() : base(null)
    {
    }

    /// <summary>
    /// Constructor initialzing the parent element.
    /// </summary>
    /// <param name="parent">Parent of the object.</param>
    public WSRibbonPanelSourceReference(WSRibbonTabSourceReference parent) : base(parent)
    {
    }

    /// <summary>
    /// <para>Find the RibbonPanelSource associated with this.</para>
    /// </summary>
    public RibbonPanelSource FindPanelSource(Collection<CustomizationSection> cuiFiles)
    {
      string menuGroup, panelSourceID;
      // A PanelId without a menu group falls back to the parent tab's menu group.
      RibbonUtil.SplitId(PanelId, out menuGroup, out panelSourceID);

      if (String.IsNullOrEmpty(menuGroup))
      {
        if (this.Parent != null)
        {
          WSRibbonTabSourceReference tab = this.Parent as WSRibbonTabSourceReference;
          if (tab != null)
            menuGroup = tab.MenuGroup;
        }
      }

      // This is expected if in the middle of panel building
      // The panel source collection hasn't been filled yet.
      return RibbonRoot.FindPanelSource(cuiFiles, menuGroup, panelSourceID);
    }

    /// <summary>
    /// <para>Create a ribbon workspace panel object from a ribbon panel.</para>
    /// </summary>
    public static WSRibbonPanelSourceReference Create(RibbonPanelSourceReference panelSourceref)
    {
      // Input validation
      if (panelSourceref == null)
      {
        return null;
      }

      // Only PanelId is taken from the source; every other setting keeps its default.
      WSRibbonPanelSourceReference wsItem = new WSRibbonPanelSourceReference();
      wsItem.PanelId = panelSourceref.PanelId;
      return wsItem;
    }    
    /// <summary>
    /// <para>Gets or sets panel to associated with a workspace.</para>
    /// </summary>
    public string PanelId
    {
      get { return msPanelId; }
      set
      {
        // There is no equality check, so assigning the same ID still records a revision.
        msPanelId = value;
        UpdateRevision();
      }
    }

    /// <summary>
    /// <para>Gets or sets whether the panel is shown in the tab of a workspace.</para>
    /// </summary>
    public bool Show
    {
      get { return mbIsVisibleInTab; }
      set
      {
        if (Show != value)
        {
          mbIsVisibleInTab = value;
          UpdateRevision();
        }
      }
    }

    /// <summary>
    /// <para>Gets or sets the orientation of the panel.</para>
    /// </summary>
    public RibbonPanelOrient Orientation
    {
      get { return mOrientation; }
      set
      {
        if (this.Orientation != value)
        {
          mOrientation = value;

          // Docking resets group and order to 0. Undocking creates a new unique group with order
          // 1, but only with a parent and section and outside parsing. During parsing, the values
          // read from the file are kept.
          if (mOrientation == RibbonPanelOrient.Docked)
          {
            FloatingGroup = 0;
            FloatingOrder = 0;
          }
          else
          {
            // because FloatingGroup is a required attribute, we need to create
            // a unique group when we undock it. Because this group is unique
            // th FloatingOrder can be 1, because it's the only one in the group.
            if (Parent != null && this.CustomizationSection != null
              && !CustomizationSection.IsParsing)
            {
              FloatingGroup = GetNewFloatingGroup();
              FloatingOrder = 1;
            }
          }

          UpdateRevision();
        }
      }
    }

    /// <summary>
    /// <para>Gets or sets the X - Coordinate of where the panel should show up.</para>
    /// </summary>
    public int XCoordinate
    {
      get { return mX; }
      set
      {
        if (XCoordinate != value)
        {
          mX = value;
          UpdateRevision();
        }
      }
    }

    /// <summary>
    /// <para>Gets or sets the Y - Coordinate of where the panel should show up.</para>
    /// </summary>
    public int YCoordinate
    {
      get { return mY; }
      set
      {
        if (YCoordinate != value)
        {
          mY = value;
          UpdateRevision();
        }
      }
    }

    /// <summary>
    /// <para>Gets or sets the floating group for the workspace panel.</para>
    /// </summary>
    public int FloatingGroup
    {
      get { return mnFloatingGroup; }
      set
      {
        if (mnFloatingGroup != value)
        {
          mnFloatingGroup = value;
          UpdateRevision();
        }
      }
    }

    /// <summary>
    /// <para>Gets or sets the floating order for the workspace panel.</para>
    /// </summary>
    public int FloatingOrder
    {
      get { return mnFloatingOrder; }
      set
      {
        if (mnFloatingOrder != value)
        {
          mnFloatingOrder = value;
          UpdateRevision();
        }
      }
    }

    /// <summary>
    /// <para>Gets or sets the orientate of the floating panel in a workspace panel.</para>
    /// </summary>
    public Orientation FloatingOrientation
    {
      get { return mnFloatingOrientation; }
      set
      {
        if (mnFloatingOrientation != value)
        {
          mnFloatingOrientation = value;
          UpdateRevision();
        }
      }
    }

    /// <summary>
    /// <para>Gets or sets the resizing order of the panel in a workspace.</para>
    /// </summary>
    public int PanelResizeOrder
    {
      get { return mPanelResizeOrder; }
      set
      {
        if (mPanelResizeOrder != value)
        {
          mPanelResizeOrder = value;
          UpdateRevision();
        }
      }
    }

    /// <summary>
    /// <para>Gather the properties of a WSRibbonPanelSourceReference to populate UI.</para>
    /// </summary>

    public override void FillPropertyBag(IPropertyBag bag)
    {
      bag.AddProperty(this, "Show", LocalAPIResources.GetString("PROP_Name_Show"), typeof(bool),
        Util.PROP_CAT_Appearance, LocalAPIResources.GetString("PROP_Description_RibbonPanel_Show"),
        Show, "", PropertyConverters.LocalizedBooleanConverter);

      bag.AddProperty(this, "Orientation", LocalAPIResources.GetString("PROP_Name_Orientation"), typeof(RibbonPanelOrient),
        Util.PROP_CAT_Appearance, LocalAPIResources.GetString("PROP_Description_RibbonPanel_Orientation"),
        Orientation, "", PropertyConverters.RibbonPanelOrientConverter);

      // Coordinates and floating orientation are listed only for floating panels.
      if (Orientation == RibbonPanelOrient.Floating)
      {
        bag.AddProperty(this, "XCoordinate", LocalAPIResources.GetString("PROP_Name_Default_X_Location"), typeof(int),
          Util.PROP_CAT_Appearance, LocalAPIResources.GetString("PROP_Description_Default_X_Location_Ribbon"),
          XCoordinate, "", PropertyConverters.NumberErrorReflector);

        bag.AddProperty(this, "YCoordinate", LocalAPIResources.GetString("PROP_Name_Default_Y_Location"), typeof(int),
          Util.PROP_CAT_Appearance, LocalAPIResources.GetString("PROP_Description_Default_Y_Location_Ribbon"),
          YCoordinate, "", PropertyConverters.NumberErrorReflector);

        bag.AddProperty(this, "FloatingOrientation", LocalAPIResources.GetString("PROP_Name_FloatingOrientation"), typeof(Autodesk.AutoCAD.Customization.Orientation),
          Util.PROP_CAT_Appearance, LocalAPIResources.GetString("PROP_Description_RibbonPanel_FloatingOrientation"),
          FloatingOrientation, "", PropertyConverters.EnumDescConverter); // non required.
      }
      bag.AddProperty(this, "PanelResizeOrder", LocalAPIResources.GetString("PROP_Name_PanelResizeOrder"), typeof(int),
        Util.PROP_CAT_Appearance, LocalAPIResources.GetString("PROP_Description_RibbonPanel_PanelResizeOrder"),
        PanelResizeOrder, "", PropertyConverters.NumberErrorReflector); // non required.
    }

    /// <summary>
    /// <para>Creates a new element holding a copy of this element's properties.</para>
    /// </summary>
    public WSRibbonPanelSourceReference Clone()
    {
      // Creating the runtime type keeps subclasses as their own type. The type needs a public
      // parameterless constructor.
      WSRibbonPanelSourceReference newItem = (WSRibbonPanelSourceReference)Activator.CreateInstance(GetType());
      newItem.CopyFrom(this);
      return newItem;
    }

    private void CopyProperties(WSRibbonPanelSourceReference item)
    {
      this.PanelId = item.PanelId;
      this.Show = item.Show;
      // Orientation is set before FloatingGroup and FloatingOrder, so the copied values replace
      // any group the Orientation setter just generated.
      this.Orientation = item.Orientation;
      this.XCoordinate = item.XCoordinate;
      this.YCoordinate = item.YCoordinate;
      this.FloatingGroup = item.FloatingGroup;
      this.FloatingOrder = item.FloatingOrder;
      this.FloatingOrientation = item.FloatingOrientation;
      this.PanelResizeOrder = item.PanelResizeOrder;
    }
    /// <summary>
    /// <para>Copies properties from provided source element.</para>
    /// <param name="item">The source item to be copied.</param> 
    /// </summary>
    public virtual void CopyFrom(WSRibbonPanelSourceReference item)
    {
      CopyProperties(item);
    }

    public override void Replace(CustomizationElement element)
    {
      base.Replace(element);
      WSRibbonPanelSourceReference item = element as WSRibbonPanelSourceReference;
      if (item == null)
      {
        throw new InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));
      }

      CopyProperties(item);
    }

    internal override string GetUIDPrefix()
    {
      // The UID prefix is "WSR" followed by the user prefix.
      return "WSR" + UserPrefix();
    }

    // Returns an integer > 0 that is not used.
    // If none of the workspace panels has a floating group number that matches a given number, that number is not taken yet.
    private int GetNewFloatingGroup()
    {
      Collection<Workspace> colWorkspaces = new Collection<Workspace>();

      foreach (Workspace wks in CustomizationSection.Workspaces)
      {
        colWorkspaces.Add(wks);
      }

      IHostServices host = CustomizationSection.HostServices;
      if (host != null && host.EnterpriseCUIFile() != null)
      {
        var enterpriseSection = host.EnterpriseCUIFile();
        foreach (Workspace wks in enterpriseSection.Workspaces)
        {
          colWorkspaces.Add(wks);
        }
      }

      // Returns the smallest positive group number that no workspace panel uses. For example, with
      // groups 1, 2 and 4 taken, it returns 3. It returns 0 only if every number is taken.
      for (int i = 1; i < Int32.MaxValue; i++)
      {
        bool bFound = false;

        // Be sure the number isn't used by any workspace panel
        foreach (Workspace wks in colWorkspaces)
        {
          foreach (WSRibbonTabSourceReference tab in wks.WorkspaceRibbonRoot.WorkspaceTabs)
          {
            foreach (WSRibbonPanelSourceReference rps in tab.Panels)
            {
              if (rps.FloatingGroup == i)
              {
                bFound = true;
                break;
              }
            }
            if (bFound)
              break;
          }

          if (bFound)
            break;
        }

        if (!bFound)
        {
          return i;
        }
      }
      return 0;
    }
  }
}
