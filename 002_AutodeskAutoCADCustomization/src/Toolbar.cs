/*
 * Models one toolbar of a MenuGroup in a customization file: its name, description, aliases,
 * orientation, visibility, default position, row count and its ordered list of items. Constructors
 * that take a parent register the new toolbar in that parent's Toolbars collection, inserting it
 * at a valid index or appending it. Constructors without a parent, and the tool-panel variants,
 * leave registration to the caller. The value setters bump the revision only when the value really
 * changes, and a rename raises ToolbarNameChanged with the old name. After a file is parsed,
 * PostProcess resolves the items, can fill an empty description from migrated help strings, and
 * post-processes the translatable strings, while FillPropertyBag exposes the editable values to a
 * property grid.
 */
using System;
using System.Collections.Specialized;
using System.Xml.Serialization;

namespace Autodesk.AutoCAD.Customization
{
/// <summary>
/// Toolbar defines a single Toolbar
/// </summary>
/// 
/// <name>AcCui Toolbar</name>
/// <namespace>Autodesk.AutoCAD.Customization</namespace>
///
/// <library>acmgdinternal.lib</library>
    [XmlType]
    public class Toolbar : CustomizationElement, ICustomizationContainer
    {
        /// <summary>
        /// Name and description are held as XlateString so they can be translated; the public
        /// string properties read them through XlateString.ToString, and the Serialized* properties
        /// expose the raw objects for XML.
        /// </summary>
        private AliasCollection _aliases;
        private XlateString m_description;
        private XlateString _name;
        private ToolbarItemCollection _toolbarItemCollection;
        private ToolbarOrient m_toolbarOrient;
        private ToolbarVisible m_toolbarVisible;
        private int m_xval;
        private int m_yval;
        private int m_rows;
        /// <summary>
        /// Set to true by both tool-panel constructors and read through IsToolPanel; every other
        /// constructor leaves it false.
        /// </summary>
        private bool _isToolPanel = false;

        #region Constructors

        /// <summary>
        /// Constructor for the Toolbar class.
        /// </summary>
        internal Toolbar ()
            :base(null)
        {
            // Creates an unattached toolbar with empty item and alias collections; it is not added
            // to any MenuGroup's Toolbars.
            _toolbarItemCollection = new ToolbarItemCollection (this);
            _aliases = new AliasCollection(this);
        }

        /// <summary>
        /// Toolbar Setter
        /// </summary>
        public Toolbar(MenuGroup parent)
            :base(parent)
        {

            // Tries the default name with 1, 2, 3 and so on appended until a candidate is both
            // free as a toolbar name and not used as an alias of another toolbar. For example, if
            // the first candidate is taken as a name and the second is some toolbar's alias, the
            // third candidate is used.
            bool bNameFree = false;
            string tempName = null;
            string defname = LocalAPIResources.GetString("CSTW_DefaultTBName");
            int i = 1;
            while (!bNameFree)
            {
                tempName = defname + i.ToString();
                bNameFree = Parent.Toolbars.IsNameFree(tempName);
                if (bNameFree && Parent.Toolbars.FindToolbarWithAlias(tempName) != null)
                {
                    //alias name is taking before item name; cannot use item name
                    bNameFree = false;
                }
                i++;
            }
            // ConstructorGuts assigns the same name again; because the Name setter ignores
            // unchanged values, that second assignment raises no revision update or event.
            Name = tempName;
            AliasCollection tAliases = new AliasCollection(this);
            tAliases.Add(tempName);
            // The defaults are visible, floating, position 200 by 200, one row, and index -1,
            // which always appends to the parent's Toolbars.
            ConstructorGuts(tempName, null, null, tAliases, true,
                    ToolbarOrient.floating, 200, 200, 1, parent, -1);
        }

        /// <summary>
        /// Toolbar Setter
        /// </summary>
        public Toolbar(String name, MenuGroup parent)
            :base(parent)
        {
            // The toolbar's own name becomes its only alias.
            AliasCollection tAliases = new AliasCollection (this);
            tAliases.Add(name);
            ConstructorGuts (name, null, null, tAliases, true,
                    ToolbarOrient.floating, 200, 200, 1, parent, -1);
        }

        /// <summary>
        /// This is internal for AddToolbar by index (which is internal)
        /// </summary>
        /// <param name="name">Name of the Toolbar to be created.</param>
        /// <param name="parent">The MenuGroup in which the Toolbar is defined.</param>
	    /// <param name="index">Position at which the Toolbar is inserted; out of range appends it.</param>
        internal Toolbar(String name, MenuGroup parent, int index)
            :base(parent)
        {
            AliasCollection tAliases = new AliasCollection (this);
            tAliases.Add(name);
            // Unlike the public overloads, this one passes a caller-chosen index, so the toolbar
            // can be inserted at a specific position.
            ConstructorGuts (name, null, null, tAliases, true,
                    ToolbarOrient.floating, 200, 200, 1, parent, index);
        }

        /// <summary>
        /// Toolbar Setter
        /// </summary>
        public Toolbar(String name, String description, String UID,
                        StringCollection aliasList,
                        bool bToolbarOn, ToolbarOrient orient,
                        int xval, int yval, int rows, MenuGroup parent)
            :base(parent)
        {
            // The caller's string list is turned into an AliasCollection owned by this toolbar.
            AliasCollection tAliases = new AliasCollection (this, aliasList);
            ConstructorGuts (name, description, UID, tAliases, bToolbarOn,
                    orient, xval, yval, rows, parent, -1);
        }

        /// <summary>
        /// Shared by the named constructors. It sets every property through its public setter,
        /// builds a fresh AliasCollection from the one passed in, and registers the toolbar with
        /// the parent last, so the toolbar is complete before it enters the collection.
        /// </summary>
        private void ConstructorGuts(String name, String description, String UID,
                        AliasCollection aliasList,
                        bool bToolbarOn, ToolbarOrient orient,
                        int xval, int yval, int rows, MenuGroup parent,
                        int index)
        {
            _toolbarItemCollection = new ToolbarItemCollection(this);
            Name = name;
            Description = description;
            // A null UID keeps whatever ElementID the base construction produced instead of
            // overwriting it.
            if (UID != null)
            {
                ElementID = UID;
            }
            _aliases = new AliasCollection(this, aliasList);
            
            ToolbarOrient = orient;

            // The boolean flag maps onto the two ToolbarVisible values show and hide.
            if (bToolbarOn)
            {
                ToolbarVisible = ToolbarVisible.show;
            }
            else
            {
                ToolbarVisible = ToolbarVisible.hide;
            }

            XCoordinate = xval;
            YCoordinate = yval;
            Rows = rows;

            // Only an index from 0 to Count - 1 inserts. With 3 toolbars, index 2 inserts before
            // the last one, while index 3 or -1 appends.
            if (index > -1 && index < Parent.Toolbars.Count)
            {
                Parent.Toolbars.Insert(index, this);
            }
            else
            {
                Parent.Toolbars.Add(this);
            }
        }

        /// <summary>
        /// Contructor
        /// </summary>
        /// <param name="toolbarIn">Toolbar on which this Toolbar is based.</param>
        /// <param name="parent">The MenuGroup in which the Toolbar is defined.</param>
        /// <param name="index">Position at which the Toolbar is inserted; out of range appends it.</param>
        public Toolbar(Toolbar toolbarIn, MenuGroup parent, int index)
            : base(parent)
        {
            // Copies the source's name, description, aliases, layout and ID, but starts with an
            // empty item collection; the source's items are not copied here.
            Name = toolbarIn.Name;
            Description = toolbarIn.Description;
            _aliases = new AliasCollection(this, toolbarIn.Aliases);
            _toolbarItemCollection = new ToolbarItemCollection(this);
            ToolbarOrient = toolbarIn.ToolbarOrient;
            ToolbarVisible = toolbarIn.ToolbarVisible;
            // The ID is assigned only when it differs ignoring case, so an ID that matches apart
            // from letter case is left as it is.
            if (!Util.IsEqualNoCase(ElementID, toolbarIn.ElementID))
            {
                ElementID = toolbarIn.ElementID;
            }
            XCoordinate = toolbarIn.XCoordinate;
            YCoordinate = toolbarIn.YCoordinate;
            Rows = toolbarIn.Rows;
            // Same placement rule as ConstructorGuts: a valid index inserts, anything else
            // appends.
            if (index > -1 && index < Parent.Toolbars.Count)
            {
                Parent.Toolbars.Insert(index, this);
            }
            else
            {
                Parent.Toolbars.Add(this);
            }
        }
        internal Toolbar(bool isToolPanel)
            :this()
        {
            // Chains to the parameterless constructor, so the tool panel has no parent and is not
            // registered in any Toolbars collection.
            _isToolPanel = true;
        }
        /// <summary>
        /// Toolbar Setter
        /// </summary>
        internal Toolbar(bool isToolPanel, MenuGroup parent) : base(parent)
        {
            // Has a parent but, unlike the other parented constructors, does not add itself to
            // Parent.Toolbars; name and layout stay at their defaults.
            _isToolPanel = true;
            _toolbarItemCollection = new ToolbarItemCollection(this);
            _aliases = new AliasCollection(this);
        }

        #endregion

        #region Properties

        /// <summary>
        /// Gets the alias list for the ToolBar.
        /// </summary>
        /// 
        [XmlElement("Alias", typeof(string))]
        public AliasCollection Aliases
        {
            get { return _aliases; }
        }

        /// <summary>
        /// Gets or sets the text description of a the Toolbar.
        /// 
        /// http://www.w3.org/TR/REC-xml/; see the XML Recommendation of 10 February 1998.
        /// </summary>
        /// 
        [XmlIgnore]
        public string Description
        {
            get
            {
                // Goes through XlateString.ToString so callers see a plain string rather than the
                // translatable wrapper.
                return XlateString.ToString(m_description);
            }
            set
            {
                // The comparison uses the getter, so an assignment equal to the current text
                // causes no revision update.
                if (Description != value)
                {
                    m_description = XlateString.Assign(this, m_description, value);
                    UpdateRevision();
                }
            }
        }
        [XmlElement("Description")]
        internal XlateString SerializedDescription
        {
            // Sets the field directly, with no revision update; PostProcess also uses this setter
            // to install a migrated help string.
            get { return m_description; }
            set
            {
                m_description = value;
            }
        }
        /// <summary>
        /// Gets or sets the name of the Toolbar.
        /// </summary>
        /// 
        [XmlIgnore]
        public string Name
        {
            get
            {
                return XlateString.ToString(_name);
            }
            set
            {
                // Rejects a blank name with ArgumentOutOfRangeException before any state changes,
                // so a failed rename leaves the toolbar untouched.
                if (Util.IsEmpty(value))
                {
                    string message = string.Format(LocalAPIResources.GetString("ERROR_value_cannot_be_blank"), "Name");
                    throw new ArgumentOutOfRangeException(message);
                }
                if (Name != value)
                {
                    // The old name is captured before the assignment so that event handlers
                    // receive both the toolbar and its previous name.
                    String oldToolbarName = Name;
                    _name = XlateString.Assign(this, _name, value);
                    UpdateRevision();
                    FireToolbarNameChanged(this, oldToolbarName);
                }
            }
        }

        [XmlElement("Name")]
        internal XlateString SerializedName
        {
            get { return _name; }
            set
            {
                // Replaces the raw XlateString without validation, revision update or
                // ToolbarNameChanged event.
                _name = value;
            }
        }

        /// <summary>
        /// Gets or sets the collection of ToolbarItems in the Toolbar.
        /// </summary>
        /// 
        [XmlElement("ToolbarButton", typeof(ToolbarButton))]
        [XmlElement("ToolbarFlyout", typeof(ToolbarFlyout))]
        [XmlElement("ToolbarControl", typeof(ToolbarControl))]
        public ToolbarItemCollection ToolbarItems
        {
            get
            {
                return _toolbarItemCollection;
            }
        }

        /// <summary>
        /// Exposes ToolbarItems as the child collection required by ICustomizationContainer.
        /// </summary>
        public CustomizationCollection ContainerCollection
        {
            get
            {
                return ToolbarItems;
            }
        }

        /// <summary>
        /// Gets or sets the Orientation of the Toolbar.
        /// </summary>
        /// 
        [XmlAttribute]
        public ToolbarOrient ToolbarOrient
        {
            get
            {
                return m_toolbarOrient;
            }
            set
            {
                // Like the other value setters, this one calls UpdateRevision only on a real
                // change.
                if (m_toolbarOrient != value)
                {
                    m_toolbarOrient = value;
                    UpdateRevision();
                }
            }
        }

        /// <summary>
        /// Gets or sets the initial visibility of the Toolbar.
        /// </summary>
        /// 
        [XmlAttribute]
        public ToolbarVisible ToolbarVisible
        {
            get
            {
                return m_toolbarVisible;
            }
            set
            {
                if (m_toolbarVisible != value)
                {
                    m_toolbarVisible = value;
                    UpdateRevision();
                }
            }
        }

        /// <summary>
        /// Gets or sets the initial X location of the Toolbar.
        /// </summary>
        /// 
        [XmlAttribute]
        public int XCoordinate
        {
            get
            {
                return m_xval;
            }
            set
            {
                if (m_xval != value)
                {
                    m_xval = value;
                    UpdateRevision();
                }
            }
        }

        /// <summary>
        /// Gets or sets the initial Y location of the Toolbar.
        /// </summary>
        /// 
        [XmlAttribute]
        public int YCoordinate
        {
            get
            {
                return m_yval;
            }
            set
            {
                if (m_yval != value)
                {
                    m_yval = value;
                    UpdateRevision();
                }
            }
        }

        /// <summary>
        /// Gets or sets the row count of the Toolbar.
        /// </summary>
        /// 
        [XmlAttribute]
        public int Rows
        {
            get
            {
                return m_rows;
            }
            set
            {
                if (m_rows != value)
                {
                    m_rows = value;
                    UpdateRevision();
                }
            }
        }
        /// <summary>
        /// Gets or sets the MenuGroup this Toolbar is a child of.
        /// </summary>
        [XmlIgnore]
        public MenuGroup Parent
        {
            get
            {
                // The base class stores the parent in a more general form, and this cast narrows
                // it to MenuGroup; a null parent stays null.
                return (MenuGroup)base.Parent;
            }

            set
            {
                base.Parent = value;
            }
        }
        #endregion

        public override void SetIsModified()
        {
            // Flags the parent's Toolbars collection as modified; an unattached toolbar does
            // nothing here.
            if (Parent != null)
            {
                Parent.SetModifiedItems(MenuGroup.ItemsCollection.Toolbars);
            }
        }

        internal bool IsToolPanel { get { return _isToolPanel; } }

        public override void Replace(CustomizationElement element)
        {
            // Only a Toolbar can replace a Toolbar; any other element type throws
            // InvalidCastException before anything is changed.
            Toolbar toolbar = element as Toolbar;
            if (toolbar == null)
            {
                throw new System.InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));
            }

            // Name is copied first, so a source with a blank name throws before the other
            // properties are overwritten.
            this.Name = toolbar.Name;
            this.Description = toolbar.Description;

            // Empties this toolbar's items; this method does not copy the source's items or
            // aliases.
            this.ToolbarItems.Clear();
            this.ToolbarOrient = toolbar.ToolbarOrient;
            this.ToolbarVisible = toolbar.ToolbarVisible;
            this.XCoordinate = toolbar.XCoordinate;
            this.YCoordinate = toolbar.YCoordinate;
            this.Rows = toolbar.Rows;

            if (!Util.IsEqualNoCase(ElementID, toolbar.ElementID))
            {
                ElementID = toolbar.ElementID;
            }

            // One modified event is raised after all properties are copied, in addition to any
            // per-setter revision updates.
            FireModifiedEvent();
        }

        #region Events/Delegates
            /// <summary>
            /// Raised by the Name setter only when the name really changes.
            /// </summary>
            public event ToolbarNameChangedEventHandler ToolbarNameChanged;

        private void FireToolbarNameChanged(Toolbar toolbar, string oldToolbarName)
        {
            // The null check avoids invoking an event that has no subscribers.
            if (ToolbarNameChanged != null)
            {
                ToolbarNameChanged(this,
                    new ToolbarNameChangedEventArgs(toolbar, oldToolbarName));
            }
        }
        #endregion

        #region Other Public Methods
        /// <summary>
        /// This function performs the second stage of the two-stage panel
        /// resolution process. 
        /// 
        /// The first stage parsed the file and built up a list of unresolved
        /// references. This stage
        /// goes through those references and completes the resolution.
        /// </summary>
        /// 
        internal override void PostProcess(ElementBase tbr)
        {
            // The base step runs first, then each item is post-processed with this toolbar as its
            // parent element.
            base.PostProcess(tbr);
            foreach (CustomizationElement item in ToolbarItems)
            {
                item.PostProcess(this);
            }

            CustWrap cust = GetCUI();
            // Help-string migration only applies to a toolbar with an ElementID and an empty or
            // null description, so an existing description is never overwritten.
            if (cust.IsMigratingHelpStrings())
            {
                if (this.ElementID != null)
                {
                    if ((this.Description == null) || (this.Description.Length == 0))
                    {
                        XlateString hs = cust.LookupMigratedHelpString(this.ElementID);
                        if (hs != null)
                        {
                            // Assigned through SerializedDescription, so migration adds no
                            // revision update.
                            SerializedDescription = hs;
                        }
                    }
                }
            }

            // Both translatable strings go through the UID table, and this runs after migration so
            // a migrated description is included.
            this.CustomizationSection.UIDTable.PostProcessXlateString(m_description);
            this.CustomizationSection.UIDTable.PostProcessXlateString(_name);
        }

        internal override string GetUIDPrefix()
        {
            // The UID prefix is "TB" followed by UserPrefix(), so toolbar IDs are distinct from
            // those of other element kinds.
            return "TB" + UserPrefix();
        }

        /// <summary>
        /// Adds one grid entry per editable property, grouped into General, Appearance, Advanced
        /// and Internal categories, with localized display names and tips.
        /// </summary>
        public override void FillPropertyBag(IPropertyBag bag)
        {
            //Name
            bag.AddProperty(this,
                "Name",
                LocalAPIResources.GetString("PROP_Name_Name"),
                typeof(string),
                Util.PROP_CAT_General,
                LocalAPIResources.GetString("PROP_DESC_Toolbar_Name"),
                Name);

            // The localized type name is inserted into the description, alias and UID tooltips
            // that follow.
            string itemTypeS = LocalAPIResources.GetString("NAME_Toolbar");
            string tipTextS = string.Format(LocalAPIResources.GetString("PROP_DESC_Description"), itemTypeS);

            //Description
            bag.AddProperty(this,
                "Description",
                LocalAPIResources.GetString("PROP_Name_Description"),
                typeof(string),
                Util.PROP_CAT_General,
                tipTextS,
                Description);

            // Enum properties use EnumDescConverter, and the integer position and row properties
            // use NumberErrorReflector.
            bag.AddProperty(this,
                "ToolbarVisible",
                LocalAPIResources.GetString("PROP_Name_Visibility"),
                typeof(ToolbarVisible),
                Util.PROP_CAT_Appearance,
                LocalAPIResources.GetString("PROP_Description_Visibility"),
                ToolbarVisible,
                "",
                PropertyConverters.EnumDescConverter);
            //ToolbarOrient
            bag.AddProperty(this,
                "ToolbarOrient",
                LocalAPIResources.GetString("PROP_Name_Orientation"),
                typeof(ToolbarOrient),
                Util.PROP_CAT_Appearance,
                LocalAPIResources.GetString("PROP_Description_Toolbar_Orientation"),
                ToolbarOrient,
                "",
                PropertyConverters.EnumDescConverter);
            bag.AddProperty(this,
                "XCoordinate",
                LocalAPIResources.GetString("PROP_Name_Default_X_Location"),
                typeof(int),
                Util.PROP_CAT_Appearance,
                LocalAPIResources.GetString("PROP_Description_Default_X_Location"),
                XCoordinate,
                "",
                PropertyConverters.NumberErrorReflector);
            bag.AddProperty(this,
                "YCoordinate",
                LocalAPIResources.GetString("PROP_Name_Default_Y_Location"),
                typeof(int),
                Util.PROP_CAT_Appearance,
                LocalAPIResources.GetString("PROP_Description_Default_Y_Location"),
                YCoordinate,
                "",
                PropertyConverters.NumberErrorReflector);
            bag.AddProperty(this,
                "Rows",
                LocalAPIResources.GetString("PROP_Name_Rows"),
                typeof(int),
                Util.PROP_CAT_Appearance,
                LocalAPIResources.GetString("PROP_Description_Rows"),
                Rows,
                "",
                PropertyConverters.NumberErrorReflector);
            tipTextS = string.Format(LocalAPIResources.GetString("PROP_Description_Aliases"), itemTypeS);
            // In a read-only section the aliases are shown as a single string; otherwise they are
            // shown as a string array edited with the named AliasEditor.
            bag.AddProperty(this,
                "Aliases",
                LocalAPIResources.GetString("PROP_Name_Aliases"),
                this.CustomizationSection.ReadOnly ? typeof(string) : typeof(string[]),     //bug 195146
                Util.PROP_CAT_Advanced,
                tipTextS,
                this.Aliases,
                "Autodesk.AutoCAD.Customization.AliasEditor",
                PropertyConverters.StringCollectionConverter);

            // unique id
            tipTextS = string.Format(LocalAPIResources.GetString("PROP_Description_UID"), itemTypeS);
            bag.AddProperty(this,
                "ElementID",
                LocalAPIResources.GetString("PROP_Name_UID"),
                typeof(string),
                Util.PROP_CAT_Advanced,
                tipTextS,
                ElementID,
                true);
            
            // Only in the build environment checked by IsQuadatorBldEnv, and only when diffs
            // exist, one Internal boolean entry per modification is added, each starting as true.
            if (CustomizationSection.IsQuadatorBldEnv()
                && CustomizationSection.mDiffs != null)
            {
                foreach (CustomizationModification mod in CustomizationSection.mDiffs)
                {
                    bag.AddProperty(this,
                        string.Empty,
                        mod.MenuGroupDisplayName,
                        typeof(bool),
                        Util.PROP_CAT_Internal,
                        "Is this Toolbar available in " + mod.MenuGroupName + " products?",
                        true,
                        "",
                        PropertyConverters.LocalizedBooleanConverter);

                }
            }
        }

        /// <summary>
        /// Adds to the caller's list the small and large image paths of every flyout item;
        /// non-flyout items are skipped.
        /// </summary>
        internal void FindImages(StringCollection images)
        {
            foreach (ToolbarItemBase item in ToolbarItems)
            {

                if (item is ToolbarFlyout && item != null)
                {
                    ToolbarFlyout toolbarFlyout = (ToolbarFlyout)item;
                    // A path is added only if it is non-empty, is recognized by Util.IsImagePath,
                    // and is not already in the list, so repeated images appear once.
                    if (!Util.IsEmpty(toolbarFlyout.SmallImage) && Util.IsImagePath(toolbarFlyout.SmallImage) &&
                        !StringArrayUtilities.Contains(images, toolbarFlyout.SmallImage, true))
                    {
                        images.Add(toolbarFlyout.SmallImage);
                    }
                    if (!Util.IsEmpty(toolbarFlyout.LargeImage) && Util.IsImagePath(toolbarFlyout.LargeImage) &&
                        !StringArrayUtilities.Contains(images, toolbarFlyout.LargeImage, true))
                    {
                        images.Add(toolbarFlyout.LargeImage);
                    }
                }
            }
        }
        #endregion
    }
}
