/*
 * Models a menu group's double-click actions and the object types, subtypes and properties listed
 * for quick properties or rollover tooltips. A double-click action ties an uppercased DXF object
 * name to a command that points at a menu macro by ID. Most constructors add the new element to
 * the parent's collection, inserting at a valid index and appending otherwise. Setters that change
 * a value call UpdateRevision, and SetIsModified flags the matching collection on the parent
 * MenuGroup. Check states of 0 or 1 move between types, subtypes and properties, with
 * PropertyChanged events raised so bound views re-read them, and PostProcess passes down from each
 * element to its command, properties and subtypes.
 */
using System;
using System.Xml.Serialization;
using Autodesk.AutoCAD.UserControls;
using System.Collections.Generic;
using System.ComponentModel;

namespace Autodesk.AutoCAD.Customization {
  /// <summary>
  /// Double click action
  /// </summary>
  [XmlType]
  public class DoubleClickAction : CustomizationElement {
    /// <summary>
    /// Name and description are kept as XlateString; the public properties convert to plain
    /// strings, and the Serialized properties expose the raw values to the XML serializer.
    /// </summary>
    private XlateString m_name;
    private XlateString m_description;
    private string m_dxfname;
    /// <summary>
    /// Set to true only while a constructor assigns DxfName, so building an action does not raise
    /// the parent's DxfName-changed notification; the DxfName setter is the only reader.
    /// </summary>
    private bool m_bSkipFireDxfNameChange;
    /// <summary>
    /// Stays null when the action is created without a macro or from a source that has no command.
    /// </summary>
    private DoubleClickCmd _doubleclickCmd;

    /// <summary>
    /// Deserialization constructor
    /// </summary>
    [Obsolete("This constructor is for internal use only and may not be available in a later release.")]
    public DoubleClickAction() : base(null) {
    }

    /// <summary>
    /// Default DoubleClickAction constructor.
    /// </summary>
    /// <param name="parent">The parent MenuGroup.</param>

    public DoubleClickAction(MenuGroup parent) : this(parent, null, null, null, null, -1) { }
    /// <summary>
    /// An index of -1, or any value outside 0..Count-1, makes the constructor append instead of
    /// insert.
    /// </summary>
    public DoubleClickAction(MenuGroup parent, int index) : this(parent, null, null, null, null, index) { }


    /// <summary>
    /// DoubleClickAction constructor.
    /// </summary>
    /// <param name="parent">The parent MenuGroup.</param>
    /// <param name="name">name of the DoubleClickAction.</param>
    public DoubleClickAction(MenuGroup parent, string name) : this(parent, name, null, null, null, -1) { }
    public DoubleClickAction(MenuGroup parent, string name, int index) : this(parent, name, null, null, null, index) { }


    /// <summary>
    /// DoubleClickAction constructor.
    /// </summary>
    /// <param name="parent">The parent MenuGroup.</param>
    public DoubleClickAction(MenuGroup parent, string name, string description, string dxfname) : this(parent, name, description, dxfname, null) { }
    public DoubleClickAction(MenuGroup parent, string name, string description, string dxfname, int index) : this(parent, name, description, dxfname, null, index) { }

    /// <summary>
    /// DoubleClickAction constructor.
    /// </summary>
    /// <param name="parent">The parent MenuGroup.</param>
    public DoubleClickAction(MenuGroup parent, string name, string description, string dxfname, MenuMacro menuMacro) : this(parent, name, description, dxfname, menuMacro, -1) { }

    /// <summary>
    /// The default name is worked out before this action joins Parent.DoubleClickActions, so it is
    /// only compared with actions that already exist. Example with three actions: index 1 inserts
    /// at position 1, while index 3 or -1 appends as the fourth.
    /// </summary>
    public DoubleClickAction(MenuGroup parent, string name, string description, string dxfname, MenuMacro menuMacro, int index) : base(parent) {
      Name = name;
      if (Name == null) { Name = GetDefaultName(); }
      Description = description;
      // Turns notification off around the DxfName assignment, because a newly built action has no
      // prior name for the parent to react to.
      m_bSkipFireDxfNameChange = true;
      DxfName = dxfname;
      m_bSkipFireDxfNameChange = false;

      // Wraps the macro in a new DoubleClickCmd that stores only the macro's ElementID.
      if (menuMacro != null) { _doubleclickCmd = new DoubleClickCmd(this, menuMacro); }

      if (index > -1 && index < Parent.DoubleClickActions.Count) {
        Parent.DoubleClickActions.Insert(index, this);
      } else {
        Parent.DoubleClickActions.Add(this);
      }
    }


    public DoubleClickAction(MenuGroup parent, DoubleClickAction sourceDoubleClickAction)
      : this(parent, sourceDoubleClickAction, -1) { }

    /// <summary>
    /// Copy constructor. If parent or source is null it returns early, and the new action is then
    /// not added to any collection. The name is copied without the uniqueness search that
    /// GetDefaultName performs.
    /// </summary>
    public DoubleClickAction(MenuGroup parent, DoubleClickAction sourceDoubleClickAction, int index)
      : base(parent) {
      if (Parent == null) { return; }
      if (sourceDoubleClickAction == null) { return; }
      Name = sourceDoubleClickAction.Name;
      Description = sourceDoubleClickAction.Description;
      m_bSkipFireDxfNameChange = true;
      DxfName = sourceDoubleClickAction.DxfName;
      m_bSkipFireDxfNameChange = false;
      // The command is copied through the DoubleClickCmd copy constructor, which clones the
      // referenced macro instead of reusing the source's macro ID.
      if (sourceDoubleClickAction.DoubleClickCmd != null) {
        _doubleclickCmd = new DoubleClickCmd(this, sourceDoubleClickAction.DoubleClickCmd);
      }
      if (index > -1 && index < Parent.DoubleClickActions.Count) {
        Parent.DoubleClickActions.Insert(index, this);
      } else {
        Parent.DoubleClickActions.Add(this);
      }
    }

    /// <summary>
    /// Name
    /// </summary>
    [XmlIgnore]
    public string Name {
      get { return XlateString.ToString(m_name); }
      set {
        // Comparing with the current value first means an unchanged assignment does not bump the
        // revision.
        if (Name != value) {
          m_name = XlateString.Assign(this, m_name, value);
          UpdateRevision();
        }
      }
    }

    /// <summary>
    /// Maps the raw XlateString to the "Name" XML element; its setter skips UpdateRevision, so
    /// loading from XML does not count as an edit.
    /// </summary>
    [XmlElement("Name")]
    internal XlateString SerializedName {
      get { return m_name; }
      set { m_name = value; }
    }

    [XmlIgnore]
    public string Description {
      get { return XlateString.ToString(m_description); }
      set {
        if (Description != value) {
          m_description = XlateString.Assign(this, m_description, value);
          UpdateRevision();
        }
      }
    }

    /// <summary>
    /// Same raw mapping for "Description", also without a revision update.
    /// </summary>
    [XmlElement("Description")]
    internal XlateString SerializedDescription {
      get { return m_description; }
      set { m_description = value; }
    }

    /// <summary>
    /// Dxf Name
    /// </summary>
    [XmlAttribute]
    public string DxfName {
      get { return m_dxfname; }
      set {
        if (m_dxfname != value) {
          // The old name is captured before it is overwritten so the parent's notification can
          // receive both values.
          string originalDxfName = DxfName; // keep track of the prior dxf name
          // The stored value is uppercased, for example "line" becomes "LINE".
          m_dxfname = value.ToUpper();
          UpdateRevision();

          // Fires only outside the constructors and only when the action has a parent.
          if (!m_bSkipFireDxfNameChange && Parent != null) Parent.FireDoubleClickDxfNameChanged(this, originalDxfName);
        }
      }
    }

    /// <summary>
    /// Gets or sets the associated DoubleClickCmd.
    /// </summary>
    public DoubleClickCmd DoubleClickCmd {
      get { return _doubleclickCmd; }
      set {
        if (_doubleclickCmd != value) {
          // The old macro ID is read before the field is replaced, because the reference update
          // below needs both the old and the new ID.
          string oldMacroID = (_doubleclickCmd != null) ? _doubleclickCmd.MacroID : null;
          string newMacroID = null;
          _doubleclickCmd = value;
          // While the customization section is parsing, the macro reference table is left alone;
          // otherwise the CUI moves this action's reference from the old ID to the new one, and
          // either ID may be null.
          if (!CustomizationSection.IsParsing) {
            if (_doubleclickCmd != null) newMacroID = _doubleclickCmd.MacroID;
            GetCUI().UpdateMacroRef(oldMacroID, newMacroID, this);
          }
          UpdateRevision();
        }
      }
    }

    /// <summary>
    /// The parent MenuGroup.
    /// </summary>
    [XmlIgnore]
    public new MenuGroup Parent {
      get { return (MenuGroup)base.Parent; }
      set { base.Parent = value; }
    }

    public override void SetIsModified() {
      // Marks only the DoubleClickActions collection of the parent as modified.
      if (Parent != null) { Parent.SetModifiedItems(MenuGroup.ItemsCollection.DoubleClickActions); }
    }

    internal override string GetUIDPrefix() {
      // Element IDs of double-click actions start with "DC" followed by the user prefix.
      return "DC" + UserPrefix();
    }

    internal override void PostProcess(ElementBase mr) {
      // The base class receives the parent cast to MenuGroup, and then the command post-processes
      // with the same element.
      base.PostProcess((MenuGroup)mr);
      if (this.DoubleClickCmd != null) {
        this.DoubleClickCmd.PostProcess(mr);
      }
    }

    #region IPropertyBag Members

    /// <summary>
    /// Shows Name, Description, DxfName and ElementID in the property bag. ElementID's description
    /// is built by formatting the UID text with the localized command name.
    /// </summary>
    public override void FillPropertyBag(IPropertyBag bag) {
      bag.AddProperty(this, "Name", LocalAPIResources.GetString("PROP_Name_Name"), typeof(string), Util.PROP_CAT_General, LocalAPIResources.GetString("PROP_Description_DoubleClickAction_Name"), Name);
      bag.AddProperty(this, "Description", LocalAPIResources.GetString("PROP_Name_Description"), typeof(string), Util.PROP_CAT_General, LocalAPIResources.GetString("PROP_Description_DoubleClickAction"), Description);
      bag.AddProperty(this, "DxfName", LocalAPIResources.GetString("PROP_Name_Object"), typeof(string), Util.PROP_CAT_Advanced, LocalAPIResources.GetString("PROP_Description_DoubleClickObject_Name"), DxfName);

      string cmdName = LocalAPIResources.GetString("NAME_DoubleClickCmd");

      string guidDescription = string.Format(LocalAPIResources.GetString("PROP_Description_UID"), cmdName);
      bag.AddProperty(this, "ElementID", LocalAPIResources.GetString("PROP_Name_UID"), typeof(string), Util.PROP_CAT_Advanced, guidDescription, ElementID, true);

      // Only in the Quadator build environment, and when the section has diffs, one internal
      // boolean row is added for each modification, and each row starts as true.
      if (CustomizationSection.IsQuadatorBldEnv() && this.CustomizationSection.mDiffs != null) {
        foreach (CustomizationModification mod in this.CustomizationSection.mDiffs) {
          bag.AddProperty(this, "", mod.MenuGroupDisplayName, typeof(bool), Util.PROP_CAT_Internal, "Is this Double Click Action available in " + mod.MenuGroupName + " products?", true, "", PropertyConverters.LocalizedBooleanConverter);
        }
      }
    }

    #endregion
    /// <summary>
    /// Tries the template followed by 1, 2, 3 and so on until no action in Parent has that name.
    /// Example: with template T and existing actions "T1" and "T2", "T1" and "T2" are rejected and
    /// "T3" is returned. The loop ends because the list is finite.
    /// </summary>
    private string GetDefaultName() {
      bool found = false;
      string sName = null;
      string sTemplate = LocalAPIResources.GetString("CSTW_DefaultDCName");
      int idx = 1;

      while (!found) {
        sName = sTemplate + idx.ToString();
        found = true;
        foreach (DoubleClickAction tAction in Parent.DoubleClickActions) {
          if (sName == tAction.Name) {
            found = false;
            break;
          }
        }
        // idx is also incremented after the attempt that succeeds, which has no effect because
        // sName is already fixed.
        idx++;
      }
      return sName;
    }
  }

  /// <summary>
  /// Reference from a double-click action to a menu macro, held as a MacroID through
  /// CustomizationReference.
  /// </summary>
  [XmlType]
  public class DoubleClickCmd : CustomizationReference {
    [Obsolete("This constructor is for internal use only and may not be available in a later release.")]
    public DoubleClickCmd() : base(null) { }   

    public DoubleClickCmd(DoubleClickAction parent) : base(parent) { }


    /// <summary>
    /// Stores the macro's ElementID as the reference, or null when no macro is given.
    /// </summary>
    public DoubleClickCmd(DoubleClickAction parent, MenuMacro menuMacro) : base(parent, (menuMacro == null) ? null : menuMacro.ElementID) { }

    /// <summary>
    /// Copy constructor. The source's macro is cloned in the customization section and the new
    /// command points to the clone, so the two commands do not share a macro. The early returns
    /// leave MacroID unset.
    /// </summary>
    public DoubleClickCmd(DoubleClickAction parent, DoubleClickCmd sourceDoubleClickCmd)
      : base(parent) {
      if (Parent == null) { return; }
      if (sourceDoubleClickCmd == null) { return; }
      if (sourceDoubleClickCmd.MenuMacroReference != null) {
        MenuMacro newMenuMacro = parent.CustomizationSection.CloneMenuMacro(sourceDoubleClickCmd.MenuMacroReference, false);
        MacroID = newMenuMacro.ElementID;
      }
    }

    internal override void PostProcess(ElementBase mr) {
      base.PostProcess((MenuGroup)mr);
    }

    #region IPropertyBag Members

    public override void FillPropertyBag(IPropertyBag bag) {
      // Adds rows only when the command refers to a macro.
      if (MacroID != null) { addProperties(bag, false, true); }
    }

    #endregion
  }

  /// <summary>
  /// A drawing object class listed under quick properties or rollover tooltips. It owns a lazily
  /// filled property collection, optional subtypes, display flags that feed the tooltip text, and a
  /// check state derived from its subtypes.
  /// </summary>
  [XmlType]
  public class ObjectType
    : CustomizationElement, INotifyPropertyChanged, ICustomizationContainer {
    #region Private Fields
    private bool _bEnabled;
    private bool _bOverridden;
    private bool _bIsAnyPropertySelected; //aka: Not Blank

    private string _overrideMenuName;
    /// <summary>
    /// The type's own check state, 0 or 1. The state getter ignores it whenever subtypes exist.
    /// </summary>
    private int _state;

    private string _className;
    private bool _bIsTooltip;
    private bool _bIsVisible;
    private bool _bIsSubType;
    private List<ObjectSubtype> _subtypeList;
    private XlateString _displayName;
    private bool _bIsEntityType;
    #endregion

    #region Internal Fields
    /// <summary>
    /// Filled on first read of PropCollection, or only marked as initialized by
    /// GetPropertyCollection.
    /// </summary>
    internal PropertyCollection _propCollection;
    #endregion

    #region Internal Constructors
    /// <summary>
    /// Constructor used for deserialization. The class name and display name arrive later from XML,
    /// and the type is not added to any collection.
    /// </summary>
    internal ObjectType() : base(null) {
      _subtypeList = new List<ObjectSubtype>();
      _state = 0;
      _bIsSubType = false;
      _bEnabled = true;
      _bOverridden = false;
      _bIsAnyPropertySelected = true;
      _propCollection = new PropertyCollection(this);
      _bIsEntityType = true;
      _bIsTooltip = false;
      _bIsVisible = true;
    }
    #endregion Internal Constructors

    #region Public Constructors

    public ObjectType(MenuGroup parent, string className, string displayName, bool bIsTooltip)
      : this(parent, className, displayName, -1, false, bIsTooltip) { }

    public ObjectType(MenuGroup parent, string className, string displayName, bool bIsSubtype, bool bIsTooltip)
      : this(parent, className, displayName, -1, bIsSubtype, bIsTooltip) { }

    /// <param name="index">The index specifying the position where the newly inserted ObjectType is to be placed within the collection.</param>
    public ObjectType(MenuGroup parent, string className, string displayName, int index, bool bIsSubtype, bool bIsTooltip)
      : base(parent) {
      _state = 0;
      _className = className;
      // DisplayName rejects blank values with ArgumentOutOfRangeException, so such a call fails
      // before the type is added to a list.
      DisplayName = displayName;
      _bIsTooltip = bIsTooltip;

      // Subtypes are not put into either MenuGroup list and are expected to live in their parent
      // type's SubtypeList. Other types go to RolloverTooltipObjectTypes when bIsTooltip is true
      // and to QuickPropertiesObjectTypes otherwise.
      if (!bIsSubtype) {
        ObjectTypeCollection col = null;
        if (_bIsTooltip) {
          col = Parent.RolloverTooltipObjectTypes;
        } else {
          col = Parent.QuickPropertiesObjectTypes;
        }

        if (index > -1 && index < col.Count) {
          col.Insert(index, this);
        } else {
          col.Add(this);
        }
      }

      // These fields are set after the type is inserted. In this constructor IsVisible is true
      // even for AcDbEntity, unlike in the copy constructors.
      _subtypeList = new List<ObjectSubtype>();

      _bIsSubType = bIsSubtype;
      _bEnabled = true;
      _bOverridden = false;
      _bIsAnyPropertySelected = true;
      _propCollection = new PropertyCollection(this);
      _bIsEntityType = true;
      _bIsVisible = true;
    }

    /// <summary>
    /// Copies only the class name, display name and enabled flag; subtypes and properties start
    /// empty. The target list follows the bIsTooltip argument, not the source, so a
    /// quick-properties type can be copied into the tooltip list.
    /// </summary>
    public ObjectType(MenuGroup parent, ObjectType sourceObjectType, bool bIsTooltip, int index)
      : base(parent) {
      _className = sourceObjectType.ClassName;
      DisplayName = sourceObjectType.DisplayName;
      _bEnabled = sourceObjectType._bEnabled;
      _bIsTooltip = bIsTooltip;

      ObjectTypeCollection col = null;
      if (_bIsTooltip) {
        col = Parent.RolloverTooltipObjectTypes;
      } else {
        col = Parent.QuickPropertiesObjectTypes;
      }

      if (index > -1 && index < col.Count) {
        col.Insert(index, this);
      } else {
        col.Add(this);
      }

      _subtypeList = new List<ObjectSubtype>();

      _bIsSubType = false;
      _bOverridden = false;
      _bIsAnyPropertySelected = true;
      _propCollection = new PropertyCollection(this);
      _bIsEntityType = true;
      // An ordinal comparison; any class name other than exactly "AcDbEntity" stays visible.
      if ((_className != null) && (_className.CompareTo("AcDbEntity") == 0)) {
        // Make the base class of all entities invisible in the UI
        _bIsVisible = false;
      } else {
        _bIsVisible = true;
      }
    }

    /// <summary>
    /// Same copy as above, but it is not added to any collection, so the caller must place it.
    /// </summary>
    public ObjectType(MenuGroup parent, ObjectType sourceObjectType, bool bIsTooltip)
      : base(parent) {
      _className = sourceObjectType.ClassName;
      DisplayName = sourceObjectType.DisplayName;
      _bEnabled = sourceObjectType._bEnabled;
      _bIsTooltip = bIsTooltip;

      _subtypeList = new List<ObjectSubtype>();

      _bIsSubType = false;
      _bOverridden = false;
      _bIsAnyPropertySelected = true;
      _propCollection = new PropertyCollection(this);
      _bIsEntityType = true;
      if ((_className != null) && (_className.CompareTo("AcDbEntity") == 0)) {
        // Make the base class of all entities invisible in the UI
        _bIsVisible = false;
      } else {
        _bIsVisible = true;
      }
    }
    #endregion Public Constructors

    #region Public Properties
    /// <summary>
    /// Plain flags with no revision update; ObjectTypeToolTip reads them.
    /// </summary>
    [XmlIgnore]
    public bool isEnabled {
      get {
        return _bEnabled;
      }
      set {
        _bEnabled = value;
      }
    }
    [XmlIgnore]
    public bool isOverridden {
      get {
        return _bOverridden;
      }
      set {
        _bOverridden = value;
      }
    }
    /// <summary>
    /// Set If any of the properties for this currently selected is NOT blank
    /// </summary>
    [XmlIgnore]
    public bool isAnyPropertySelected {
      get {
        return _bIsAnyPropertySelected;
      }
      set {
        _bIsAnyPropertySelected = value;
      }
    }
    /// <summary>
    /// Text appended to the "overridden" tooltip message.
    /// </summary>
    [XmlIgnore]
    public string OverrideMenuName {
      get {
        return _overrideMenuName;
      }
      set {
        if (_overrideMenuName != value) {
          _overrideMenuName = value;
        }
      }
    }
    #endregion

    #region Public Methods

    /// <summary>
    /// Sends the value to each subtype's state setter. Each subtype then calls this type's
    /// checkState, so one PropertyChanged("state") is raised per subtype.
    /// </summary>
    public void setSubItemState(int newVal) {
      if (SubtypeList.Count <= 0) { return; }

      foreach (ObjectType item in SubtypeList) {
        item.state = newVal;
      }
    }
    /// <summary>
    /// Without subtypes, returns _state. With subtypes, returns the common state if they all agree
    /// and 2 otherwise; subtypes 1,1,1 give 1 and 1,0,1 give 2. Each subtype's state is read
    /// through this same getter.
    /// </summary>
    public int state {
      get {
        if (SubtypeList.Count == 0) { return _state; }

        int iVal = 0;
        for (int i = 0; i < SubtypeList.Count; i++) {
          ObjectType ot = SubtypeList[i];

          if (i == 0) {
            iVal = ot.state;
          } else {
            if (iVal != ot.state) { return 2; }
          }
        }

        return iVal;
      }
      set {
        // Only 0 and 1 can be set; 2 exists only as a derived mixed state.
        if ((value < 0) || (value > 1)) {
          string sMsg = string.Format(LocalAPIResources.GetString("ERROR_property_state_out_of_range"));
          throw new ArgumentOutOfRangeException(sMsg);
        }

        // A type with subtypes passes the value down first. A leaf that is a subtype tells its
        // parent so that the parent's derived state is re-read.
        if (SubtypeList.Count > 0) {
          setSubItemState(value);
          _state = value;
        } else {
          _state = value;

          if (_bIsSubType == true) {
            // A subtype reaches its parent type through ParentObjectType.
            ObjectSubtype sub = this as ObjectSubtype;
            ObjectType ot = sub.ParentObjectType;
            ot.checkState();
          }
        }

        OnPropertyChanged("state");
      }
    }

    /// <summary>
    /// Raises only the event; the state value is worked out again when the getter is read.
    /// </summary>
    public void checkState() {
      OnPropertyChanged("state");
    }
    #endregion

    #region event INotifyPropertyChanged valueModified

    public event PropertyChangedEventHandler PropertyChanged;

    protected void OnPropertyChanged(string name) {
      // The handler is copied to a local so that an unsubscribe between the null check and the
      // call cannot leave a null delegate to invoke.
      PropertyChangedEventHandler handler = PropertyChanged;
      if (handler != null) {
        handler(this, new PropertyChangedEventArgs(name));
      }
    }
    #endregion

    #region PropertyCollection
    /// <summary>
    /// One time initialization of the PropertyCollection.
    /// </summary>
    [XmlIgnore]
    public PropertyCollection PropCollection {
      // Generates once: only when host services exist, no parsing is under way, and the class is
      // not AcDbEntity. Initialized is set before GeneratePropertyCollection runs, so a re-entrant
      // read during generation returns the collection instead of generating again.
      get {
        if (!_propCollection.Initialized) {
          // For AcDbEntity the collection is never generated here and keeps whatever it already
          // holds.
          if ((CustomizationSection.HostServices != null) && (!CustomizationSection.IsParsing) &&
            (!(_className.CompareTo("AcDbEntity") == 0))) {
            _propCollection.Initialized = true;
            CustomizationSection.HostServices.GeneratePropertyCollection(this);
          }
        }

        return _propCollection;
      }
    }

    /// <summary>
    /// Marks the collection as initialized without generating it, except for AcDbEntity, so later
    /// reads of PropCollection do not call the host.
    /// </summary>
    internal PropertyCollection GetPropertyCollection() {
      if (!(_className.CompareTo("AcDbEntity") == 0)) { _propCollection.Initialized = true; }
      return _propCollection;
    }
    #endregion
    [XmlIgnore]
    public string ClassName {
      get { return _className; }
      set {
        // Only a real change of class name bumps the revision.
        if (_className != value) {
          _className = value;
          UpdateRevision();
        }
      }
    }

    [XmlIgnore]
    public bool IsTooltip {
      get { return _bIsTooltip; }
      set { _bIsTooltip = value; }
    }
    [XmlIgnore]
    public bool IsVisible {
      get { return _bIsVisible; }
      set { _bIsVisible = value; }
    }

    [XmlIgnore]
    public bool IsSubType {
      get { return _bIsSubType; }
      set { _bIsSubType = value; }
    }

    [XmlIgnore]
    public List<ObjectSubtype> SubtypeList {
      get { return _subtypeList; }
    }

    [XmlIgnore]
    public string DisplayName {
      get { return XlateString.ToString(_displayName); }
      set {
        // Blank display names are rejected before the comparison, so even an unchanged blank value
        // throws.
        if (Util.IsEmpty(value)) {
          string sMsg = string.Format(LocalAPIResources.GetString("ERROR_value_cannot_be_blank"), "Name");
          throw new ArgumentOutOfRangeException(sMsg);
        }
        if (DisplayName != value) {
          _displayName = XlateString.Assign(this, _displayName, value);
          UpdateRevision();
        }
      }
    }
    /// <summary>
    /// Raw XlateString for the "Name" XML element; setting it skips validation and the revision
    /// update.
    /// </summary>
    [XmlElement("Name")]
    internal XlateString SerializedDisplayName {
      get { return _displayName; }
      set {
        _displayName = value;
      }
    }
    /// <summary>
    /// Whether this object represents an Entity or a non-Entity (DBObject or Subtype of a DBObject)
    /// </summary>
    [XmlIgnore]
    public bool IsEntityType {
      get { return _bIsEntityType; }
      set { _bIsEntityType = value; }
    }

    [XmlIgnore]
    public string ObjectTypeToolTip {
      // The order of checks sets precedence: no property selected, then overridden, then disabled,
      // then the default text. For example, a type that is both overridden and disabled gets the
      // override text plus OverrideMenuName. The QP_ or RT_ resources are chosen by IsTooltip.
      get {
        if (!IsTooltip) {
          // Check if this ObjectType IsQp
          if (!_bIsAnyPropertySelected) return LocalAPIResources.GetString("QP_ObjectTypeToolTip_3");
          if (_bOverridden) return LocalAPIResources.GetString("QP_ObjectTypeToolTip_2") + this.OverrideMenuName;
          if (!_bEnabled) return LocalAPIResources.GetString("QP_ObjectTypeToolTip_4");
          return LocalAPIResources.GetString("QP_ObjectTypeToolTip_1");
        } else {
          // Check if this ObjectType IsTooltip
          if (!_bIsAnyPropertySelected) return LocalAPIResources.GetString("RT_ObjectTypeToolTip_3");
          if (_bOverridden) return LocalAPIResources.GetString("RT_ObjectTypeToolTip_2") + this.OverrideMenuName;
          if (!_bEnabled) return LocalAPIResources.GetString("RT_ObjectTypeToolTip_4");
          return LocalAPIResources.GetString("RT_ObjectTypeToolTip_1");
        }
      }
    }

    [XmlIgnore]
    public new MenuGroup Parent {
      get { return (MenuGroup)base.Parent; }
      set { base.Parent = value; }
    }

    public override void SetIsModified() {
      if (Parent != null) {
        // Flags the collection that matches the tooltip flag, because the two lists are tracked
        // apart.
        if (IsTooltip)
          Parent.SetModifiedItems(MenuGroup.ItemsCollection.RolloverTooltipObjectTypes);
        else
          Parent.SetModifiedItems(MenuGroup.ItemsCollection.QuickPropertiesObjectTypes);
      }
    }

    /// <summary>
    /// Post-processes the base first, then each property with this type as parent, then each
    /// subtype. Reading _propCollection directly avoids starting host generation.
    /// </summary>
    internal override void PostProcess(ElementBase mr) {
      base.PostProcess((MenuGroup)mr);
      foreach (ObjectPropertyBase p in _propCollection) {
        p.PostProcess(this);
      }
      foreach (ObjectSubtype ost in SubtypeList) {
        ost.PostProcess(mr);
      }
    }

    #region ICustomizationContainer Members

    /// <summary>
    /// Goes through PropCollection, so reading it can generate the property collection.
    /// </summary>
    public CustomizationCollection ContainerCollection {
      get { return this.PropCollection; }
    }

    /// <summary>
    /// Any element that is not an ObjectType throws InvalidCastException. Otherwise it is cloned
    /// into the quick-properties list of the section's menu group, and the modified event fires.
    /// </summary>
    public override void Replace(CustomizationElement element) {
      ObjectType ot = element as ObjectType;
      if (ot == null) {
        throw new System.InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));
      } else {
        if (ot != null) CustomizationSection.MenuGroup.QuickPropertiesObjectTypes.Clone(ot, null);
      }
      this.FireModifiedEvent();
    }

    #endregion
  }

  /// <summary>
  /// An ObjectType flagged as a subtype and linked to a parent type, with a GUID string. Its
  /// tooltip flag comes from the parent, and it is not added to any MenuGroup list.
  /// </summary>
  public class ObjectSubtype : ObjectType {
    private string m_strGUID;
    private ObjectType _parentObjectType;

    /// <summary>
    /// Runs the internal base constructor, so a deserialized subtype starts with IsSubType false
    /// and no parent type until these are set.
    /// </summary>
    internal ObjectSubtype() {
      _parentObjectType = null;
    }

    public ObjectSubtype(MenuGroup parent, string className,
      string displayName, string sGUID, ObjectType parentOT)
      : base(parent, className, displayName, true, parentOT.IsTooltip) {
      m_strGUID = sGUID;
      _parentObjectType = parentOT;
    }
    public string GUID {
      get { return m_strGUID; }
      set { m_strGUID = value; }
    }

    [XmlIgnore]
    public ObjectType ParentObjectType {
      get { return _parentObjectType; }
      set { _parentObjectType = value; }
    }
  }

  /// <summary>
  /// Shared base for object properties and property categories: a validated name, an abstract check
  /// state, and a revision that is frozen while quick properties are being filled.
  /// </summary>
  [XmlType]
  public abstract class ObjectPropertyBase
    : CustomizationElement, INotifyPropertyChanged {
    private XlateString _name;

    internal ObjectPropertyBase() : base(null) { }

    public ObjectPropertyBase(CustomizationElement parent)
      : base(parent) { }


    internal ObjectPropertyBase(CustomizationElement parent, string name)
      : base(parent) {
      // While quick properties are being filled, the user version is reset to 0 so generated
      // entries do not appear as user edits.
      if (CustomizationSection.IsPopulatingQuickProperties) {
        Revision.SerializedUserVersion = 0;
      }

      Name = name;
    }
    /// <summary>
    /// Copy constructor: takes the source's revision and raw name and then joins the parent's
    /// collection. Indices 0..Count are inserted, so Count adds at the end. With 4 items, index 4
    /// inserts last, and 5 or -1 append.
    /// </summary>
    public ObjectPropertyBase(ObjectPropertyBase source, ObjectType parent, int index)
      : base(null) {
      SerializedRevision = source.Revision;
      Parent = parent;
      this.SerializedName = source.SerializedName;

      // Reading PropCollection here can trigger host generation for the parent before this
      // property is added.
      if (index < 0 || index > parent.PropCollection.Count) {
        parent.PropCollection.Add(this);
      } else {
        parent.PropCollection.Insert(index, this);
      }
    }
    public ObjectPropertyBase(ObjectPropertyBase source, ObjectPropertyCategory parent, int index)
      : base(null) {
      SerializedRevision = source.Revision;
      Parent = parent;
      this.SerializedName = source.SerializedName;

      // Same index rule as above, applied to the category's PropertyList.
      if (index < 0 || index > parent.PropertyList.Count) {
        parent.PropertyList.Add(this);
      } else {
        parent.PropertyList.Insert(index, this);
      }
    }
    internal override void UpdateRevision() {
      // Revision updates are skipped entirely while quick properties are being filled.
      if (!CustomizationSection.IsPopulatingQuickProperties) { base.UpdateRevision(); }
    }

    [XmlIgnore]
    public string Name {
      get { return XlateString.ToString(_name); }
      set {
        // Blank names throw before the comparison, so no element can have a blank name set through
        // this setter.
        if (Util.IsEmpty(value)) {
          string sMsg = string.Format(LocalAPIResources.GetString("ERROR_value_cannot_be_blank"), "Name");
          throw new ArgumentOutOfRangeException(sMsg);
        }

        if (this.Name != value) {
          _name = XlateString.Assign(this, _name, value);
          UpdateRevision();
        }
      }
    }

    [XmlElement("Name")]
    internal XlateString SerializedName {
      get { return _name; }
      set {
        _name = value;
      }
    }

    public bool isCategory {
      get {
        ObjectPropertyCategory opc = this as ObjectPropertyCategory;
        if (opc != null) { return true; }
        return false;
      }
    }

    /// <summary>
    /// Walks up Parent links until it finds an ObjectType or runs out. A property inside a category
    /// inside a type resolves to the type; with no ObjectType above, it returns null.
    /// </summary>
    public ObjectType objectType {
      get {
        ElementBase el = Parent;
        while (!(el is ObjectType) && el != null) {
          el = el.Parent;
        }
        return (el as ObjectType);
      }
    }

    #region event INotifyPropertyChanged valueModified
    public event PropertyChangedEventHandler PropertyChanged;

    protected void OnPropertyChanged(string name) {
      PropertyChangedEventHandler handler = PropertyChanged;
      if (handler != null) {
        handler(this, new PropertyChangedEventArgs(name));
      }
    }
    #endregion

    public abstract int state { get; set; }

    /// <summary>The check states of a quick property (0 unchecked, 1 checked).</summary>
    public static class ObjectPropertyState {
      /// <summary>
      /// Check-state values accepted by the state setters.
      /// </summary>
      public const int Unmarked = 0;
      public const int Marked = 1;
    }

    internal override void PostProcess(ElementBase mr) {
      base.PostProcess(mr);
    }
  }
  /// <summary>
  /// A leaf property with a check state; dispid and guid identify it, and a dynamic flag controls
  /// which of the two applies.
  /// </summary>
  public class ObjectProperty
    : ObjectPropertyBase {
    private int _state;
    private bool _isDynamic;
    private bool _compareByGuid;

    private int _dispid;
    private string _guid;

    /// <summary>
    /// Used for deserialization; such properties start checked (1), while the public constructors
    /// start unchecked (0).
    /// </summary>
    internal ObjectProperty() {
      _state = 1;
    }

    public ObjectProperty(ObjectType parent, string name)
      : base(parent, name) {
      _state = 0;
      // Reading PropCollection may generate the parent's collection before this property is
      // appended.
      parent.PropCollection.Add(this);
    }

    public ObjectProperty(ObjectPropertyCategory parent, string name)
      : base(parent, name) {
      _state = 0;
      parent.PropertyList.Add(this);
    }

    /// <summary>
    /// Starts unchecked; only the name and revision come from the source, through the base
    /// constructor.
    /// </summary>
    public ObjectProperty(ObjectProperty source, ObjectType parent, int index)
      : base(source, parent, index) {
      _state = 0;
    }

    /// <summary>
    /// Copies the state and all identifying fields from the source.
    /// </summary>
    public ObjectProperty(ObjectProperty source, ObjectPropertyCategory parent, int index)
      : base(source, parent, index) {
      _state = source.state;
      _isDynamic = source.isDynamic;
      _compareByGuid = source.compareByGuid;
      _dispid = source.dispid;
      _guid = source.guid;
    }

    /// <summary>
    /// Accepts any ObjectPropertyBase: the state is always copied, and the dynamic, GUID and dispid
    /// fields only when the source is an ObjectProperty. The property is always appended.
    /// </summary>
    public ObjectProperty(ObjectPropertyBase source, ObjectPropertyCategory parent)
      : base(source, parent, -1) {
      _state = source.state;

      if (source is ObjectProperty) {
        ObjectProperty o = (ObjectProperty)source;
        _isDynamic = o.isDynamic;
        _compareByGuid = o.compareByGuid;
        _dispid = o.dispid;
        _guid = o.guid;
      }
    }


    public override int state {
      get {
        return _state;
      }
      set {
        // Values outside 0..1 throw ArgumentOutOfRangeException; 2 is never stored on a property.
        if ((value < 0) || (value > 1)) {
          string sMsg = string.Format(LocalAPIResources.GetString("ERROR_property_state_out_of_range"));
          throw new ArgumentOutOfRangeException(sMsg);
        }
        // On a real change, state and both checkbox tooltip texts depend on the value, so all
        // three change events fire. A parent category then re-raises its state and bumps its
        // revision, and a parent type only bumps its revision.
        if (_state != value) {
          _state = value;
          UpdateRevision();

          OnPropertyChanged("state");
          OnPropertyChanged("PropertyCheckBoxToolTip1");
          OnPropertyChanged("PropertyCheckBoxToolTip2");

          if (Parent is ObjectPropertyCategory) {
            ObjectPropertyCategory opc = Parent as ObjectPropertyCategory;
            opc.checkState();
            opc.UpdateRevision();
          } else if (Parent is ObjectType) {
            ObjectType ot = Parent as ObjectType;
            ot.UpdateRevision();
          }
        }
      }
    }

    public bool isDynamic {
      get { return _isDynamic; }
      set {
        _isDynamic = value;

        //-23:  Opm dynamic property case.
        if (_isDynamic) {
          // Turning dynamic on overwrites dispid with -23; turning it off clears guid to an empty
          // string and leaves dispid unchanged.
          _dispid = -23;
        } else {
          _guid = string.Empty;
        }
      }
    }

    public bool compareByGuid {
      get { return _compareByGuid; }
      set { _compareByGuid = value; }
    }

    /// <summary>
    /// XmlIgnore keeps dispid and guid out of XML serialization, including the value isDynamic
    /// sets.
    /// </summary>
    [XmlIgnore]
    public int dispid {
      get { return _dispid; }
      set { _dispid = value; }
    }

    [XmlIgnore]
    public string guid {
      get { return _guid; }
      set { _guid = value; }
    }

    [XmlIgnore]
    public string PropertyCheckBoxToolTip1 {
      // Heading line of the checkbox tooltip, always ending in a newline. The QP_ or RT_ prefix
      // comes from the owning type's IsTooltip. The first fixed GUID selects the CustomAttributes
      // text and the second the DynamicProperty text; any other property gets the on or off text
      // by state.
      get {
        ObjectType ot = null;
        ot = objectType;

        // Need to know if we are in QP or RT in order to provide the preface...
        if (!ot.IsTooltip) {
          // Check if this Property IsQp
          if ((this.guid != null) && (this.guid.CompareTo("{0A7F463D-88F1-48EC-A27B-32740FAE3B3D}") == 0)) {
            return LocalAPIResources.GetString("QP_CustomAttributes") + "\n";
          } else if ((this.guid != null) && (this.guid.CompareTo("{98AE4556-95E9-406B-A0A4-0233683F68C3}") == 0)) {
            return LocalAPIResources.GetString("QP_DynamicProperty") + "\n";
          } else {
            if (this.state == 1)
              return LocalAPIResources.GetString("QP_PropertyCheckBoxOn") + "\n";
            else
              return LocalAPIResources.GetString("QP_PropertyCheckBoxOff") + "\n";
          }
        } else {
          // Check if this Property IsRT
          if ((this.guid != null) && (this.guid.CompareTo("{0A7F463D-88F1-48EC-A27B-32740FAE3B3D}") == 0)) {
            return LocalAPIResources.GetString("RT_CustomAttributes") + "\n";
          } else if ((this.guid != null) && (this.guid.CompareTo("{98AE4556-95E9-406B-A0A4-0233683F68C3}") == 0)) {
            return LocalAPIResources.GetString("RT_DynamicProperty") + "\n";
          } else {
            if (this.state == 1)
              return LocalAPIResources.GetString("RT_PropertyCheckBoxOn") + "\n";
            else
              return LocalAPIResources.GetString("RT_PropertyCheckBoxOff") + "\n";
          }
        }
      }
    }

    [XmlIgnore]
    public string PropertyCheckBoxToolTip2 {
      // Body text that matches the heading above. For ordinary properties it joins two resources:
      // state 1 gives the "Will" text plus the "Exclude" text, and state 0 gives the "WillNot"
      // text plus the "Include" text.
      get {
        ObjectType ot = null;
        ot = objectType;

        // Need to know if we are in QP or RT in order to provide the preface...
        if (!ot.IsTooltip) {
          // Check if this Property IsQp
          if ((this.guid != null) && (this.guid.CompareTo("{0A7F463D-88F1-48EC-A27B-32740FAE3B3D}") == 0)) {
            return LocalAPIResources.GetString("QP_CustomAttributesMsg");
          } else if ((this.guid != null) && (this.guid.CompareTo("{98AE4556-95E9-406B-A0A4-0233683F68C3}") == 0)) {
            return LocalAPIResources.GetString("QP_DynamicPropertyMsg");
          } else {
            if (this.state == 1)
              return LocalAPIResources.GetString("QP_PropertyCheckBoxWillMsg") + LocalAPIResources.GetString("QP_PropertyCheckExcludeMsg");
            else
              return LocalAPIResources.GetString("QP_PropertyCheckBoxWillNotMsg") + LocalAPIResources.GetString("QP_PropertyCheckIncludeMsg");
          }
        } else {
          // Check if this Property IsRT
          if ((this.guid != null) && (this.guid.CompareTo("{0A7F463D-88F1-48EC-A27B-32740FAE3B3D}") == 0)) {
            return LocalAPIResources.GetString("RT_CustomAttributesMsg");
          } else if ((this.guid != null) && (this.guid.CompareTo("{98AE4556-95E9-406B-A0A4-0233683F68C3}") == 0)) {
            return LocalAPIResources.GetString("RT_DynamicPropertyMsg");
          } else {
            if (this.state == 1)
              return LocalAPIResources.GetString("RT_PropertyCheckBoxWillMsg") + LocalAPIResources.GetString("RT_PropertyCheckExcludeMsg");
            else
              return LocalAPIResources.GetString("RT_PropertyCheckBoxWillNotMsg") + LocalAPIResources.GetString("RT_PropertyCheckIncludeMsg");
          }
        }
      }
    }

    #region IPropertyBag Members

    /// <summary>
    /// Adds no rows, so ObjectProperty shows nothing in the property bag.
    /// </summary>
    public override void FillPropertyBag(IPropertyBag bag) {
    }

    #endregion
  }
}
