using System.Xml.Serialization;

namespace Autodesk.AutoCAD.Customization
{
    /// <summary>
    /// A class that acts as a scriptable container for toolbar buttons.
    /// </summary>
    [XmlType]
    public class ToolPanel : Toolbar, ICustomizationContainer
    {
        internal ToolPanel() : base(true) { }

        /// <summary> 
        /// Simplest constructor; just takes a menu group to put the toolbar in.
        /// A tool panel name will be automatically assigned
        /// </summary>
        public ToolPanel(MenuGroup parent) : this(parent, false)
        { }

        /// <summary>
        /// Overloaded constructor. Has an extra flag to signal that this tool panel is being created as a flyout.
        /// </summary>
        public ToolPanel(MenuGroup parent, bool bForFlyout) : base(true, parent)
        {
            bool bNameFound = false;
            string newToolPanelName = null;
            // The base name differs only by whether the panel is a flyout; a numeric suffix
            // starting at 1 is then appended until the result is free.
            string baseName = bForFlyout ? 
                              LocalAPIResources.GetString("CSTW_DefaultFlyoutName") : 
                              LocalAPIResources.GetString("CSTW_DefaultTPName");
            int index = 1;

            // Loops until a candidate is free both as a name and as an alias; with "Panel" as base
            // it tries "Panel1", "Panel2", and so on.
            while (!bNameFound)
            {
                newToolPanelName = baseName + index.ToString();
                bNameFound = Parent.ToolPanels.IsNameFree(newToolPanelName);

                // Check for aliases. We do not want to use a name that exists, even as an alias.
                // Ex. '2Panel5' has '5' as an alias. We do not want to create a third panel called '2Panel5'
                if (bNameFound && Parent.ToolPanels.FindToolPanelWithAlias(newToolPanelName) != null)
                    bNameFound = false;
                // Incremented even on the last pass, so index ends one past the suffix actually
                // used.
                index += 1;
            }
            Name = newToolPanelName;

            // Index -1 makes ConstructorGuts append the new panel at the end of the parent's tool
            // panel list.
            ConstructorGuts(newToolPanelName, null, null, parent, -1);
        }

        /// <summary> 
        /// Constructor; takes a name and the menu group to put the toolbar in.
        /// </summary>
        public ToolPanel(string name, MenuGroup parent) : base(true, parent)
        {
            ConstructorGuts(name, null, null, parent, -1);
        }
        
        /// <summary>
        /// Constructor; takes a name, a description, the UID, and the menu 
        /// group to put the toolbar in.
        /// </summary>
        public ToolPanel(string name, string description, string UID,
                         MenuGroup parent) : base(true, parent)
        {
            ConstructorGuts(name, description, UID, parent, -1);
        }

        /// <summary>
        /// Shared by the constructors: sets name and description, keeps the existing ElementID when
        /// UID is null, adds the name as the first alias and registers the panel with the parent.
        /// </summary>
        private void ConstructorGuts(string name, string description, string UID,
                                        MenuGroup parent, int index)
        {
            Name = name;
            Description = description;
            if (UID != null)
            {
                ElementID = UID;
            }

            Aliases.Add(name);
            // An index outside 0..Count-1, including -1, appends instead of inserting, so an
            // out-of-range index never throws here.
            if ((index > -1) && (index < Parent.ToolPanels.Count))
            {
                Parent.ToolPanels.Insert(index, this);
            }
            else
            {
                Parent.ToolPanels.Add(this);
            }
        }

        public ToolPanel(ToolPanel toolpanelIn, MenuGroup parent, int index) : this((Toolbar)toolpanelIn, parent, index) { }

        /// <summary>
        /// Copies name, description, aliases and ElementID from any Toolbar but not its items; the
        /// new panel is registered in the parent's tool panel list.
        /// </summary>
        internal ToolPanel(Toolbar toolbarIn, MenuGroup parent, int index) : base(true, parent)
        {
            Name = toolbarIn.Name;
            Description = toolbarIn.Description;
            foreach (string alias in toolbarIn.Aliases)
            {
                Aliases.Add(alias);
            }
            // ElementID is assigned only when it differs ignoring case, so an equal UID differing
            // only in case keeps the current spelling.
            if (!Util.IsEqualNoCase(ElementID, toolbarIn.ElementID))
                ElementID = toolbarIn.ElementID;

            if ((index > -1) && (index < Parent.ToolPanels.Count))
            {
                Parent.ToolPanels.Insert(index, this);
            }
            else
            {
                Parent.ToolPanels.Add(this);
            }
        }

        /// <summary>
        /// Disabling this field because the setter from the base class does some magic.
        /// </summary>
        [XmlIgnore]
        public new MenuGroup Parent
        {
            get { return base.Parent; }
            set { base.Parent = value; }
        }

        // Used to make sure that the dashboard tool panels are saved to the file no matter what
        public override void SetIsModified()
        {
            if (Parent != null)
                Parent.SetModifiedItems(MenuGroup.ItemsCollection.DashboardToolPanels);
        }


        /// <summary>
        /// Method to replace this tool panel's contents with those from some other tool panel.
        /// </summary>
        public override void Replace(CustomizationElement element)
        {
            ToolPanel tbr = element as ToolPanel;
            if (tbr == null)
                throw new System.InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));

            Name = tbr.Name;
            Description = tbr.Description;
            ToolbarItems.Clear();
            if (!Util.IsEqualNoCase(ElementID, tbr.ElementID))
                ElementID = tbr.ElementID;

            FireModifiedEvent();
        }

        /// <summary>
        /// Items are post-processed after the base so each item sees this panel as its parent.
        /// </summary>
        internal override void PostProcess(ElementBase tbr)
        {
            base.PostProcess(tbr);
            foreach (CustomizationElement item in ToolbarItems)
                item.PostProcess(this);

            // CUI file does not have alias. Name should be used.
            // But the alias should be unique.
            if (Aliases.Count <= 0)
            {
                if (Name != null && Parent.ToolPanels.IsNameFree(Name))
                {
                    Aliases.Add(Name);
                }
                else
                {
                    Name = Parent.ToolPanels.NextName();
                    Aliases.Add(Name);
                }
            }

            // we may need to look up our help...
            CustWrap cui = this.GetCUI();
            // A migrated help string is used only when the description is empty, so an existing
            // description always wins.
            if (cui.IsMigratingHelpStrings() && this.ElementID != null)
            {
                if (Description == null || Description.Length == 0)
                {
                    XlateString xl = cui.LookupMigratedHelpString(this.ElementID);
                    if (xl != null)
                        SerializedDescription = xl;
                }
            }
            this.CustomizationSection.UIDTable.PostProcessXlateString(SerializedDescription);
            this.CustomizationSection.UIDTable.PostProcessXlateString(SerializedName);
        }

        internal override string GetUIDPrefix()
        {
            return "TPL" + UserPrefix();
        }

        public override void FillPropertyBag(IPropertyBag bag)
        {
            // Name is read-only unless in the build environment or already user-modified.
            bag.AddProperty(this, "Name", LocalAPIResources.GetString("PROP_Name_Name"),
                typeof(string), Util.PROP_CAT_General, LocalAPIResources.GetString("PROP_DESC_Toolbar_Name"), Name,
                !(CustomizationSection.IsBldEnv() || this.UserModified()));
            string menuName = LocalAPIResources.GetString("NAME_ToolPanel");
            string desc = string.Format(LocalAPIResources.GetString("PROP_DESC_Description"), menuName);
            bag.AddProperty(this, "Description", LocalAPIResources.GetString("PROP_Name_Description"),
                typeof(string), Util.PROP_CAT_General, desc, Description);
            bag.AddProperty(this, "Rows", LocalAPIResources.GetString("PROP_Name_Rows"),
                typeof(int), Util.PROP_CAT_Appearance, LocalAPIResources.GetString("PROP_Description_Rows"), Rows, "", PropertyConverters.NumberErrorReflector, true);
            desc = string.Format(LocalAPIResources.GetString("PROP_Description_Aliases"), menuName);
            // Aliases are shown as a single string when the section is read-only and as an
            // editable string array otherwise.
            bag.AddProperty(this, "Aliases", LocalAPIResources.GetString("PROP_Name_Aliases"),
                (CustomizationSection.ReadOnly ? typeof(string) : typeof(string[])), Util.PROP_CAT_Advanced, desc, Aliases, "Autodesk.AutoCAD.Customization.AliasEditor", PropertyConverters.StringCollectionConverter);
            desc = string.Format(LocalAPIResources.GetString("PROP_Description_UID"), menuName);
            bag.AddProperty(this, "ElementID", LocalAPIResources.GetString("PROP_Name_UID"),
                typeof(string), Util.PROP_CAT_Advanced, desc, ElementID, true);

            if (CustomizationSection.IsQuadatorBldEnv() && CustomizationSection.mDiffs != null)
                foreach (CustomizationModification diff in CustomizationSection.mDiffs)
                    bag.AddProperty(this, "", diff.MenuGroupDisplayName, typeof(bool), Util.PROP_CAT_Internal, "Is this Tool Panel available in " + diff.MenuGroupName + " products?", true, "", PropertyConverters.LocalizedBooleanConverter);
        }

        /// <summary>
        /// Returns the index of the row break item that ends the passed
        /// row. Ex. 1 is first row.
        /// </summary>
        public int indexOfRowBreak(int row)
        {
            if (row >= Rows)
                return ToolbarItems.Count;
            return indexOfRowStart(row + 1) - 1;
        }

        /// <summary>
        /// Returns the index of the first item in builder for the passed row.
        /// Ex. 1 is first row.
        /// </summary>
        public int indexOfRowStart(int row)
        {
            int currentRow = 1;
            int index;
            for (index = 0; (index < ToolbarItems.Count) && (currentRow < row); index++)
            {
                ToolbarButton b = ToolbarItems[index] as ToolbarButton;
                if ((b != null) && (b.IsRowBreak))
                    currentRow++;
            }
            return index;
        }

        /// <summary>
        /// Returns the number of rows in this tool panel.
        /// </summary>
        public int Rows
        {
            get
            {
                int row = 1;
                for (int i = 0; i < ToolbarItems.Count; i++)
                {
                    ToolbarButton b = ToolbarItems[i] as ToolbarButton;
                    if ((b != null) && (b.IsRowBreak))
                        row++;
                }
                return row;
            }
        }
    }
}
