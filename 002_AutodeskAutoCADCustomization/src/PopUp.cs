using System;
using System.Xml.Serialization;
using System.Collections.Specialized;

namespace Autodesk.AutoCAD.Customization
{
	/// <summary>
	/// The PopMenuRef class is used to reference an existing PopMenu object by 
	/// its UID (ElementID).  This is used in cases where the menu may exist as 
	/// its own child of the MenuGroup (flyout), or in cases where it is 
	/// referenced by some other menu as a sub-menu, for example.  These objects 
	/// will appear in the PopMenu's "PopMenuItems" collection.
	/// </summary>
	[XmlType]
	[XmlRoot(IsNullable=false)]   
	public class PopMenuRef : PopMenuItemBase
	{
		private string		m_pUID;
		
		/// <summary>
		/// Default constructor. For object construction needed for serialization.
		/// </summary>
		internal PopMenuRef() : base(null){}

		/// <summary>
		/// The PopMenuRef constructor inserts a new PopMenu object into the
		/// internal representation of the CUI file.
		/// </summary>
		public PopMenuRef(PopMenu popMenu, PopMenu parent, int index) : base(parent)
		{
		    MenuReference = popMenu.ElementID;

		    if ((index > -1) && (index < Parent.PopMenuItems.Count))
		        Parent.PopMenuItems.Insert(index, this);
		    else
		        Parent.PopMenuItems.Add(this);
		}

		/// <summary>
		/// This property contains the UID of the PopMenu referenced by this object.
		/// </summary>
		[XmlAttribute]
		public string	MenuReference
		{
		    get { return m_pUID; }
		    set
		    {
		        // Revision is bumped only on an actual change.
		        if (m_pUID != value)
		        {
		            m_pUID = value;
		            UpdateRevision();
		        }
		    }
		}
		
		/// <summary>
		/// Disabling this field because the setter from the base class does some magic.
		/// </summary>
		[XmlIgnore]
		public new PopMenu Parent
		{
			get { return base.Parent; }
			set { base.Parent = value; }
		}

		/// <summary>
		/// Method to replace this PopMenuRef's contents with those from some other PopMenuRef.
		/// </summary>
		public override void Replace(CustomizationElement item)
		{
			PopMenuRef pmr = item as PopMenuRef;
			if (pmr == null)
				throw new System.InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));

			MenuReference = pmr.MenuReference;
			if (!Util.IsEqualNoCase(ElementID, pmr.ElementID))
				ElementID = pmr.ElementID;
		}

		internal override void PostProcess(ElementBase pm) { base.PostProcess((PopMenu)pm); }

		internal override string GetUIDPrefix()
		{
			return "PMR" + UserPrefix();
		}

		/// <summary>
		/// Shows the referenced menu's properties; if the UID resolves to no menu, the bag is left
		/// empty.
		/// </summary>
		public override void FillPropertyBag(IPropertyBag bag)
		{
			PopMenu pm = GetCUI().getPopMenu(MenuReference);
			if (pm != null)
			{
				pm.GetPropertyBagForSubMenu(bag);
				if (CustomizationSection.IsQuadatorBldEnv() && CustomizationSection.mDiffs != null)
					foreach (CustomizationModification diff in CustomizationSection.mDiffs)
						bag.AddProperty(this, "", diff.MenuGroupDisplayName, typeof(bool), Util.PROP_CAT_Internal, "Is this Pop Menu Ref available in " + diff.MenuGroupName + " products?", true, "", PropertyConverters.LocalizedBooleanConverter);
			}
		}
		
		/// <summary>
		/// Propagates vertical support to the referenced menu as well, when it can be found.
		/// </summary>
		internal override void SetVerticalSupport(string str, bool value)
		{
			base.SetVerticalSupport(str, value);
			PopMenu pm = GetCUI().getPopMenu(MenuReference);
			
			if (pm != null)
				pm.SetVerticalSupport(str, value);
		}
	}

	/// <summary>
	/// The PopMenuItem class is used to represent either a single menu item and 
	/// its associated menu macro or a separator normally found in a pop-up 
	/// menu.  These objects appear in the "PopMenuItems" collection of the 
	/// PopMenu class.  If the "MacroID" 
	/// property (string) is not set (null), the object acts as a separator.  
	/// The MacroID property will otherwise refer to an instance of the MenuMacro 
	/// class, which it can obtain through the ElementID property of the
	/// MenuMacro instance.
	/// </summary>
	[XmlType]
	public class PopMenuItem : PopMenuItemBase, IReference
	{
		private XlateStringRef _nameRef = null;
		private string m_oldDieselString = null;
		private string _loader = null;
		
		private string m_macroID = null;
		private string m_oldMnemonic = null;
		private int m_oldMnemonicIndex = -1;

		 /// <summary>
		 /// Default constructor. For object construction needed for serialization.
		 /// </summary>
		 internal PopMenuItem() : base(null) { }

	     /// <summary>
		 /// The PopMenuItem insertion constructor appends a new separator item to the
		 /// parent menu.
		 /// </summary>
		 /// <param name="parent">Parent object</param>
		 public PopMenuItem(PopMenu parent) : base(parent)
		 {
		     m_macroID = null;
		     Parent.PopMenuItems.Add(this);
		 }
		
		/// <summary>
		/// Overloaded PopMenuItem constructor. Inserts the new object in given index
		/// </summary>
		public PopMenuItem(PopMenu parent, int index) : base(parent)
		{
		    m_macroID = null;
		    if ((index > -1) && (index < Parent.PopMenuItems.Count))
		        Parent.PopMenuItems.Insert(index, this);
		    else
		        Parent.PopMenuItems.Add(this);
		}

	     /// <summary>
		 /// The PopMenuItem insertion constructor inserts a new PopMenuItem object into the
		 /// internal representation of the CUI file.  It does not
		 /// generate a new macro and instead uses the macro passed on as the
		 /// new item's macro.
		 /// </summary>
		 /// <param name="menuMacro">Menu Macro</param>
		 /// <param name="name">Name for the menu item</param>
		 /// <param name="parent">Parent object</param>
		 /// <param name="index">Insertion index</param>
		 public PopMenuItem(MenuMacro menuMacro, string name, PopMenu parent, int index) : this(menuMacro, name, null, parent, index) { }

		/// <summary>
		/// The PopMenuItem insertion constructor inserts a new PopMenuItem object into the
		/// internal representation of the CUI file.  It does not
		/// generate a new macro and instead uses the macro passed on as the
		/// new item's macro.
		/// </summary>
		/// <param name="menuMacro">Menu Macro</param>
		/// <param name="name">Name of the new item</param>
		/// <param name="insertBefore">Not used</param>
		/// <param name="parent">Parent for this pop menu item</param>
		/// <param name="index">Insertion index</param>
		public PopMenuItem(MenuMacro menuMacro, string name, PopMenuItemBase insertBefore, PopMenu parent, int index) : base(parent)
		{
		    m_macroID = menuMacro.ElementID;
		    _nameRef = new XlateStringRef(name, this);
		    
		    if ((index > -1) && (index < Parent.PopMenuItems.Count))
		        Parent.PopMenuItems.Insert(index, this);
		    else
		        Parent.PopMenuItems.Add(this);
		}

	     /// <summary>
		 /// Insertion constructor for PopMenuITem instances. Follows copy semantics. A new menu macro
         /// is created.
		 /// </summary>
		 /// <param name="source">Item to copy</param>
		 /// <param name="parent">Parent object</param>
		 /// <param name="index">Insertion index</param>
		 public PopMenuItem(PopMenuItem source, PopMenu parent, int index) : base(parent)
		 {
		     if (source == null)
		         return;

		     if (!source.IsSeparator)
		     {
		         // create new macro
		         MenuMacro menuMacro = CustomizationSection.CloneMenuMacro(source.MenuMacroReference, false);
		         MacroID = menuMacro.ElementID;
		         _nameRef = new XlateStringRef(source.Name, this);
		     }

		     if ((index > -1) && (index < Parent.PopMenuItems.Count))
		         Parent.PopMenuItems.Insert(index, this);
		     else
		         Parent.PopMenuItems.Add(this);
		 }

		
		/// <summary>
		/// This property will return true if the item does not map to a macro.  In 
		/// this case, the menu item is a 'separator'.  For example, the item "--" 
		/// will map to a separator.
		/// </summary>
		[XmlAttribute]
		public bool IsSeparator
		{
		    // MacroID is the only test: an item with a name but no macro is still a separator.
		    get { return (MacroID == null); }
		}
		
		/// <summary>
		/// Read Only property to determine if this pop menu item contains any diesel code in its name
		/// </summary>
		[XmlAttribute]
		public bool HasDiesel
		{
		    get
		    {
		        if (_nameRef == null)
		            return false;
		        else
		            return _nameRef.HasDiesel;
		    }
		}

		/// <summary>
		/// The Name setter
		/// There is a private setter, only to distinguish the migrated name 
		/// from the normal string version.
		/// </summary>
		[XmlAttribute]
		internal string OldDieselString 
		    { set { m_oldDieselString = value; } }

		/// <summary>
		/// The Loader path for this item.
		/// </summary>
		[XmlAttribute]
		public string Loader
		{
		    get { return _loader; }
		    set { _loader = value; }
		}


		/// <summary>
		    /// A reference to the Menu Macro UID
		    /// </summary>
		    public virtual string MacroID
		    {
		        get { return m_macroID; }
		        // Outside parsing, the section's macro reference bookkeeping is updated from the
		        // old to the new UID, so references stay consistent.
		        set
		        {
		            if (m_macroID != value)
		            {
		                string oldVal = m_macroID;
		                m_macroID = value;
		                if (!CustomizationSection.IsParsing)
		                    GetCUI().UpdateMacroRef(oldVal, m_macroID, this);
		                UpdateRevision();
		            }
		        }
		    }

		    public MenuMacro MenuMacroReference
		    {
		        get { return (MenuMacro)CustomizationSection.UIDTable[MacroID]; }
		    }

		/// <summary>
		/// String representing the mnemonic character. The old (R18 beta) format 
		/// would just prefix the mnemonic character with a "&" sign.
		/// This setter is used only indirectly, just to establish the name as a 
		/// migrated value.
		/// </summary>
		internal string OldMnemonic
		    { set { m_oldMnemonic = value; } }

		/// <summary>
		/// String representing the mnemonic index of the mnemonic character in 
		/// the string. If the old Mnemonic exists but no index, the 
		/// pop-up name parsing will for now still act as if all was well.
		/// </summary>
		internal int OldMnemonicIndex
		    { set { m_oldMnemonicIndex = value; } }
		
		/// <summary>
		/// The as-displayed Name (including any mnemonic character information), presumably only to be shown visually
		/// </summary>
		public string Name
		{
		    get
		    {
		        if (_nameRef == null)
		            return null;
		        return _nameRef.Text;
		    }
		    set
		    {
		        // Null drops the name reference entirely; a repeated null still bumps the revision
		        // only when a non-null value is set.
		        if (value == null)
		        {
		            _nameRef = null;
		            return;
		        }
		        else if (_nameRef == null)
		        {
		            _nameRef = new XlateStringRef(value, this);
		        }
		        else if (_nameRef.Text != value)
		        {
		            _nameRef.Text = value;
		        }
		        UpdateRevision();
		    }
		}

		/// <summary>
		    /// This will return the value of "Name" property with the "&" 
		    /// characters removed (normally used to indicate mnemonic 
		    /// characters).
		    /// </summary>
		    public string DisplayName
		    {
		        get
		        {
		            // For non-separators this dereferences _nameRef, so it throws if the name was
		            // never set.
		            if (IsSeparator)
		                return "--";

		            return XlateStringRef.GetDisplayName(_nameRef.Text);
		        }
		    }

		    internal XlateStringRef SerializedNameRef
		    {
		        get { return _nameRef; }
		        set { _nameRef = value; }
		    }

		/// <summary>
		/// Method to replace this pop menu item's contents with those from some other pop menu item.
		/// </summary>
		public override void Replace(CustomizationElement item)
		{
			PopMenuItem pmi = item as PopMenuItem;
			if (pmi == null)
				throw new System.InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));

			// Name is copied before MacroID; a null name clears the name reference.
			Name = pmi.Name;
			MacroID = pmi.MacroID;
			if (!Util.IsEqualNoCase(ElementID, pmi.ElementID))
				ElementID = pmi.ElementID;
		}

		internal override void PostProcess(ElementBase pm)
		{
			base.PostProcess((PopMenu)pm);
			if (!IsSeparator)
			{
				// Rebuilds a missing name from the macro's name, applying legacy mnemonic and
				// DIESEL data once, then clears that data so it is not applied again.
				if (_nameRef == null)
				{
					CustWrap cui = GetCUI();
					MenuMacro mac = cui.getMenuMacro(MacroID);

					// this should never happen, but we can recover
					_nameRef = new XlateStringRef(mac.macro.SerializedName, this);

					// check for migrate
					_nameRef.Text = XlateStringRef.FixupLegacyName(_nameRef.Text, m_oldMnemonicIndex, m_oldMnemonic, m_oldDieselString);
					m_oldDieselString = null;
					m_oldMnemonicIndex = -1;
					m_oldMnemonic = null;
				}
				_nameRef.PostProcess(this);
			}

			// Registered for every item, separators included.
			CustomizationReference.AddMacroRef(this);
		}

		internal override string GetUIDPrefix()
		{
			return "PMI" + UserPrefix();
		}

		public override void FillPropertyBag(IPropertyBag bag)
		{
		    if (IsSeparator)
		    {
		        bag.AddProperty(this, "IsSeparator", LocalAPIResources.GetString("PROP_Name_Is_separator"),
		            typeof (bool), Util.PROP_CAT_General,
		            LocalAPIResources.GetString("PROP_Description_Is_separator"), IsSeparator, "",
		            PropertyConverters.LocalizedBooleanConverter, true);
		    }
		    else
		    {
		        bag.AddProperty(this, "Name", LocalAPIResources.GetString("PROP_Name_Name"),
		            typeof (string), Util.PROP_CAT_Display_Name,
		            LocalAPIResources.GetString("PROP_Description_MenuItem_Name"), Name);
		        addProperties(bag, true, true);
		    }
		}

		protected void addProperties(IPropertyBag bag, bool includeImages, bool includeName)
		{
			MenuMacro mm = this.MenuMacroReference;
			if (mm != null)
				mm.macro.addProperties(bag, includeImages, includeName);

			string desc = string.Format(LocalAPIResources.GetString("PROP_Description_UID"), LocalAPIResources.GetString("NAME_MenuItem"));
			bag.AddProperty(this, "MacroID", LocalAPIResources.GetString("PROP_Name_UID"),
				typeof(string), Util.PROP_CAT_Advanced, desc, MacroID, true);
			if (CustomizationSection.IsQuadatorBldEnv() && CustomizationSection.mDiffs != null)
				foreach (CustomizationModification diff in CustomizationSection.mDiffs)
					bag.AddProperty(this, "", diff.MenuGroupDisplayName, typeof(bool), Util.PROP_CAT_Internal, "Is this Pop Menu Item available in " + diff.MenuGroupName + " products?", true, "", PropertyConverters.LocalizedBooleanConverter);
		}
	}

    /// <summary>
    /// The PopMenu class represents a pop-up menu holding PopMenuItem
    /// and PopMenuRef objects.
    /// </summary>
    [XmlType]
    public class PopMenu : CustomizationElement, ICustomizationContainer
    {
        private AliasCollection _aliases;
        private XlateString m_description = null;
        private PopMenuItemCollection _popMenuItems;
        private XlateString _name = null;
      
        /// <summary>
        /// Default constructor. For object construction needed for serialization.
        /// </summary>
        internal PopMenu() : base(null)
        {
            _popMenuItems = new PopMenuItemCollection(this);
            _aliases = new AliasCollection(this);
        }

        /// <summary>
        /// The PopMenu constructor is used to create a new PopMenu object.
        /// </summary>
        /// <param name="name">The name (string) of the menu object.</param>
        /// <param name="aliasList">A StringCollection representing the 
        /// aliases.</param>
        /// <param name="tag">The UID provided for this element.</param>
        /// <param name="menuGroup">The menu group to which this menu belongs.</param>
        public PopMenu(string name, StringCollection aliasList, string tag, MenuGroup menuGroup) : base(menuGroup)
        {
            // Aliases are wrapped in a collection owned by this menu before ConstructorGuts copies
            // them again.
            AliasCollection aliaslist = new AliasCollection(this, aliasList);
            ConstructorGuts(name, null, aliaslist, tag, menuGroup, -1);
        }

        public PopMenu(PopMenu popIn, MenuGroup menuGroup, int index) : base(menuGroup)
        {
            ConstructorGuts(popIn.Name, popIn.Description, popIn.Aliases, 
                popIn.ElementID, menuGroup, index);
        }

        private void ConstructorGuts(string name, string description,
                AliasCollection aliasList, string tag, MenuGroup menuGroup, 
                int index)
        {
            Name = name;
            Description = description;
            if (tag != null)
                ElementID = tag;
            _aliases = new AliasCollection(this, aliasList);
            _popMenuItems = new PopMenuItemCollection(this);
            if ((index > -1) && (index < Parent.PopMenus.Count))
            {
                Parent.PopMenus.Insert(index, this);
            }
            else
            {
                Parent.PopMenus.Add(this);
            }       
        }

		/// <summary>
		/// A collection of aliases.
		/// </summary>
		[XmlElement("Alias", typeof(string))]
	    public AliasCollection Aliases
	    {
	        get
	        {
	            if (_aliases == null)
	                _aliases = new AliasCollection(this);
	            return _aliases; 
	        }
	    }

		/// <summary>
		/// A user-readable name for the object, presumably only to be shown visually
		/// </summary>
		[XmlIgnore]
		public string Name
		{
		    get { return XlateString.ToString(_name); }
		    set
		    {
		        // Blank names are rejected with ArgumentOutOfRangeException, so every PopMenu
		        // keeps a non-empty name.
		        if (Util.IsEmpty(value))
		        {
		            string message = 
		            string.Format(LocalAPIResources.GetString("ERROR_value_cannot_be_blank"), "Name");
		            throw new System.ArgumentOutOfRangeException(message);
		        }
		        if (Name != value)
		        {
		            _name = XlateString.Assign(this, _name, value);
		            UpdateRevision();
		        }
		    }
		}

		[XmlElement("Name")]
		internal XlateString SerializedName
		{
		    get { return _name; }
		    set { _name = value; }
		}

		/// <summary>
		/// A user-readable description for the object, presumably only to be shown visually
		/// </summary>
		[XmlIgnore]
		public string Description
		{
		    get { return XlateString.ToString(m_description); }
		    set
		    {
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
		    get { return m_description; }
		    set { m_description = value; }
		}

		/// <summary>
		/// A collection of pop-up menu items within this pop-up (child).  The 
		/// child items can be regular pop-up items with macros 
		/// (PopMenuItem), or they may be references to other entire pop-up 
		/// menus (PopMenuRef) (for example, sub-pop-ups).
		/// </summary>
		[XmlElement("PopMenuItem", typeof(PopMenuItem))]
		[XmlElement("PopMenuRef", typeof(PopMenuRef))]
		public PopMenuItemCollection PopMenuItems { get { return _popMenuItems; } }

		/// <summary>
		/// Returns true if this menu has at least one alias.
		/// </summary>
		[XmlIgnore]
		public bool TopLevelMenu
		{
		    get
		    {
		        if (Aliases != null && Aliases.Count > 0)
		            return true;
		        return false;
		    }
		}

		/// <summary>
		/// Returns the first alias that starts with "POP", followed by
		/// a number between 1 and 499. If there is none and the menu is not a
		/// shortcut menu, the first alias is returned.
		/// </summary>
	    public string PopAlias
	    {
	        get
	        {
	            if (Aliases.Count == 0) return null;
	            int number;
	            foreach (string alias in Aliases)
	            {
	                if (alias.ToUpper().StartsWith("POP"))
	                {
	                    number = -1;
	                    try
	                    {
	                        // Text after "POP" must parse as an integer; e.g. "POP3" returns 3 and
	                        // passes, "POPX" is skipped. Overflowing digits throw
	                        // OverflowException, which is not caught.
	                        number = Int32.Parse(alias.Substring(3, alias.Length - 3));
	                    }
	                    catch (FormatException)
	                    {
	                        continue;
	                    }
	                    if ((number > 0) && (number < 500))
	                    {
	                        return alias;
	                    }
	                }
	            }
	            // With no POP1 to POP499 alias, the first alias is returned unless the menu is a
	            // shortcut menu, in which case null.
	            if (ShortcutAlias == null)
	                return Aliases[0];
	            else
	                return null;
	        }
	    }

		/// <summary>
		/// Returns the first alias that starts with "POP", followed by
		/// a number between 500 and 998, or by 0
		/// </summary>
	    public string ShortcutAlias
	    {
	        get
	        {
	            foreach (string alias in Aliases)
	            {
	                if (alias.ToUpper().StartsWith("POP"))
	                {
	                    int number = -1;
	                    try
	                    {
	                        number = Int32.Parse(alias.Substring(3, alias.Length - 3));
	                    }
	                    catch (FormatException)
	                    {
	                        continue;
	                    }
	                    // Accepts POP500 to POP998 and POP0.
	                    if (((number > 499) && (number < 999)) || (number == 0))
	                    {
	                        return alias;
	                    }
	                }
	            }
	            return null;
	        }
	    }

	    public bool IsShortcut
	    {
	        get { return ShortcutAlias != null; }
	    }

		internal override void PostProcess(ElementBase menuGroup)
		{
			base.PostProcess(menuGroup);
			if (PopMenuItems == null)
				_popMenuItems = new PopMenuItemCollection(this);

			foreach (CustomizationElement item in PopMenuItems)
			    item.PostProcess(this);
			
			// we may need to look up our help...
			CustWrap cui = GetCUI();
			if (cui.IsMigratingHelpStrings() && this.ElementID != null)
			{
				if (Description == null || Description.Length == 0)
				{
					XlateString xl = cui.LookupMigratedHelpString(this.ElementID);
					if (xl != null)
						SerializedDescription = xl;
				}
			}
			this.CustomizationSection.UIDTable.PostProcessXlateString(m_description);
			this.CustomizationSection.UIDTable.PostProcessXlateString(_name);
		}

		internal override string GetUIDPrefix()
		{
			return "PM" + UserPrefix();
		}

		/// <summary>
		/// The parent menu (MenuGroup object) of this item.
		/// </summary>
		[XmlIgnore]
		public new MenuGroup Parent
		{
			get { return (MenuGroup)base.Parent; }
			set { base.Parent = value; }
		}
		// Used to make sure that the pop menus are saved to the file no matter what
		public override void SetIsModified()
		{
			if (Parent != null)
				Parent.SetModifiedItems(MenuGroup.ItemsCollection.PopMenus);
		}

		public string DisplayName { get { return XlateStringRef.GetDisplayName(Name); } }

		/// <summary>
		/// Method to replace this pop menu's contents with those from some other pop menu.
		/// </summary>
		public override void Replace(CustomizationElement element)
		{
			PopMenu pm = element as PopMenu;
			if (pm == null)
				throw new System.InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));

			// Aliases are replaced by the source's; the items are cleared, not copied.
			Aliases.Clear();
			foreach (string alias in pm.Aliases)
			{
				Aliases.Add(alias);
			}
			Description = pm.Description;
			if (!Util.IsEqualNoCase(ElementID, pm.ElementID))
				ElementID = pm.ElementID;

			// pm.PopMenuItems is never null.
			Name = pm.Name;
			PopMenuItems.Clear();
		}

		public override void FillPropertyBag(IPropertyBag bag)
		{
			bag.AddProperty(this, "Name", LocalAPIResources.GetString("PROP_Name_Name"),
				typeof(string), Util.PROP_CAT_General, LocalAPIResources.GetString("PROP_Description_PopMenu_Name"), Name);
			string menuName = LocalAPIResources.GetString("NAME_PopMenu");
			string desc = string.Format(LocalAPIResources.GetString("PROP_DESC_Description"), menuName);
			bag.AddProperty(this, "Description", LocalAPIResources.GetString("PROP_Name_Description"),
				typeof(string), Util.PROP_CAT_General, desc, Description);
			desc = string.Format(LocalAPIResources.GetString("PROP_Description_Aliases"), menuName);
			bag.AddProperty(this, "Aliases", LocalAPIResources.GetString("PROP_Name_Aliases"),
				(CustomizationSection.ReadOnly ? typeof(string) : typeof(string[])), Util.PROP_CAT_Advanced, desc, Aliases, "Autodesk.AutoCAD.Customization.AliasEditor", PropertyConverters.StringCollectionConverter);
			desc = string.Format(LocalAPIResources.GetString("PROP_Description_UID"), menuName);
			bag.AddProperty(this, "ElementID", LocalAPIResources.GetString("PROP_Name_UID"),
				typeof(string), Util.PROP_CAT_Advanced, desc, ElementID, true);
			if (CustomizationSection.IsQuadatorBldEnv() && CustomizationSection.mDiffs != null)
				foreach (CustomizationModification diff in CustomizationSection.mDiffs)
					bag.AddProperty(this, "", diff.MenuGroupDisplayName, typeof(bool), Util.PROP_CAT_Internal, "Is this Pop Menu available in " + diff.MenuGroupName + " products?", true, "", PropertyConverters.LocalizedBooleanConverter);
		}

		/// <summary>
		/// A read-only property that contains any diesel type usage in the Menu name.
		/// </summary>
		[XmlAttribute]
		public bool HasDiesel
		{
		    get { return XlateStringRef.ContainsDiesel(Name); }
		}

		/// <summary>
		/// A reduced set for showing a menu through a PopMenuRef: no aliases and no
		/// build-environment entries.
		/// </summary>
		public void GetPropertyBagForSubMenu(IPropertyBag bag)
		{
			bag.AddProperty(this, "Name", LocalAPIResources.GetString("PROP_Name_Name"),
				typeof(string), Util.PROP_CAT_General, LocalAPIResources.GetString("PROP_Description_PopMenu_Name"), Name);
			string menuName = LocalAPIResources.GetString("NAME_PopMenu");
			string desc = string.Format(LocalAPIResources.GetString("PROP_DESC_Description"), menuName);
			bag.AddProperty(this, "Description", LocalAPIResources.GetString("PROP_Name_Description"),
				typeof(string), Util.PROP_CAT_General, desc, Description);
			desc = string.Format(LocalAPIResources.GetString("PROP_Description_UID"), menuName);
			bag.AddProperty(this, "ElementID", LocalAPIResources.GetString("PROP_Name_UID"),
				typeof(string), Util.PROP_CAT_Advanced, desc, ElementID, true);
		}

		public CustomizationCollection ContainerCollection { get { return PopMenuItems; } }
	}
}
