/*
 * Models a screen menu inside a MenuGroup. A screen menu holds a name, a description, aliases, a
 * start line and an ordered list of ScreenMenuItem lines. The public constructors go through
 * ConstructorGuts, except that copying from a null source stops early. ConstructorGuts can
 * pre-fill 22 blank lines, then sets the text values, aliases and start line, and finally
 * registers the menu in the parent's ScreenMenus list. NumLines reports the line count and resizes
 * the list, trimming from the end or padding with blank lines. After loading, PostProcess makes
 * sure an item collection exists, post-processes each line with this menu as parent, and registers
 * the XlateStrings with the UID table. FillPropertyBag exposes the values for editing.
 */
using System;
using System.Xml;
using System.Xml.Serialization;
using System.Windows;
using System.Windows.Controls;
namespace Autodesk.AutoCAD.Customization
{
    [XmlTypeAttribute()]
    public class ScreenMenu : CustomizationElement, ICustomizationContainer
    {
        AliasCollection _aliases;
        XlateString? _name;
        XlateString? _description;
        ScreenMenuItemCollection _screenMenuItems;
        /// <summary>
        /// Backing value for StartLine; stored as given, with no range check.
        /// </summary>
        int _startLine;
        /// <summary>
        /// Leaves the menu without a parent and registers it in no list; it only creates empty item
        /// and alias collections.
        /// </summary>
        internal ScreenMenu() : base(null)
        {
            _screenMenuItems = new ScreenMenuItemCollection(this);
            _aliases = new AliasCollection(this);
        }
        /// <summary>
        /// Creates a menu whose generated name matches no sibling screen menu in the parent.
        /// </summary>
        public ScreenMenu(MenuGroup parent) : base(parent)
        {
            bool foundUnique = false;
            string name = null;
            string description = null;

            //instead of building own createScreenMenu command, create 
            //unique name here
            description = LocalAPIResources.GetString("CSTW_DefaultScMName");
            // Tries suffixes 1, 2, 3 and so on. If the resource text is B and menus B1 and B2
            // exist, B1 and B2 are rejected and B3 is used. Names are compared exactly and
            // case-sensitively.
            int i = 1;
            while (!foundUnique)
            {
                name = description + i.ToString();
                foundUnique = true;
                foreach (ScreenMenu sm in Parent.ScreenMenus)
                {
                    if (name == sm.Name)
                    {
                        foundUnique = false;
                        break;
                    }
                }
                i++;
            }
            ConstructorGuts(name,
                            null,
                            null,
                            3, true, -1);
        }
        /// <summary>
        /// Same defaults as the generated-name constructor, but with the caller's name.
        /// </summary>
        public ScreenMenu(MenuGroup parent, string name) : this(parent, name, null, null, 
            3, true)
        { }

        public ScreenMenu(MenuGroup? parent, string name, System.Collections.Specialized.StringCollection? aliases, int start, bool createBlankMenuItems) :
            this(parent, name, null, aliases, start, createBlankMenuItems)
        { }
        public ScreenMenu(MenuGroup? parent, string name, string? description, System.Collections.Specialized.StringCollection? aliasList, int start, bool createBlankMenuItems) : base(parent)
        {
            // Wraps the caller's string aliases in an AliasCollection owned by this menu.
            AliasCollection localList = new AliasCollection(this, aliasList);
            ConstructorGuts(name, description, localList, start, createBlankMenuItems, -1);
        }


        public ScreenMenu(ScreenMenu sourceMenu, MenuGroup? parent) :
            this(sourceMenu, parent, - 1)
        { }
        /// <summary>
        /// Copies name, description, aliases and start line, but passes false for
        /// createBlankMenuItems. The copy therefore starts with an empty line list, and the
        /// source's lines are not copied here. A null source returns before ConstructorGuts,
        /// leaving the item collection unset and the menu in no parent list.
        /// </summary>
        public ScreenMenu(ScreenMenu sourceMenu, MenuGroup? parent ,int index) : base(parent)
        {
            if (sourceMenu == null)
                return;
            ConstructorGuts(sourceMenu.Name,
                            sourceMenu.Description,
                            sourceMenu.Aliases,
                            sourceMenu.StartLine,
                            false,
                            index);
        }
        private void ConstructorGuts(string name,
                                     string? description,
                                     AliasCollection? aliasList,
                                     int start,
                                     bool createBlankMenuItems,
                                     int index)
        {
            _screenMenuItems = new ScreenMenuItemCollection(this);
            if (createBlankMenuItems == true)
            {
                //for mulitple screens we need all of the blank menu items
                //initially - down stream API changes tend to destroy this list, too difficult to maintain clone state
                for (int i = 0; i < 22; i++)
                {
                    AddBlankLine();
                }
            }
            Name = name;
            Description = description;
            _aliases = new AliasCollection(this, aliasList);
            // StartLine goes through its setter, so any value other than the field's initial 0
            // also bumps the revision.
            StartLine = start;
            // With three menus in the parent, index 1 inserts at position 1, while 3 or -1
            // appends.
            if ((index > -1) && (index < Parent.ScreenMenus.Count))
                Parent.ScreenMenus.Insert(index, this);
            else
                Parent.ScreenMenus.Add(this);
        }
        [XmlElement("Alias", typeof(string))]
        public AliasCollection Aliases
        {
            get
            {
                // Recreated on demand so callers never receive null.
                if (_aliases == null)
                    _aliases = new AliasCollection(this);

                return _aliases;
            }
        }

        /// <summary>
        /// Name of object
        /// </summary>
        [XmlIgnore()]
        public string? Name
        {
            get
            {
                return XlateString.ToString(_name);
            }
            set
            {
                // Only a real change replaces the XlateString and bumps the revision.
                if (Name != value)
                {
                    _name = XlateString.Assign(this, _name, value);
                    UpdateRevision();
                }
            }
        }

        /// <summary>
        /// XML-facing view of the raw XlateString; its setter skips the change check and
        /// UpdateRevision.
        /// </summary>
        [XmlElement("Name")]
        internal XlateString? SerializedName
        {
            get
            {
                return _name;
            }
            set
            {
                _name = value;
            }
        }
        [XmlIgnore()]
        public string? Description
        {
            get
            {
                return XlateString.ToString(_description);
            }
            set
            {
                if (Description != value)
                {
                    _description = XlateString.Assign(this, _description, value);
                    UpdateRevision();
                }
            }
        }

        [XmlElement("Description")]
        internal XlateString? SerializedDescription
        {
            get
            {
                return _description;
            }
            set
            {
                _description = value;
            }
        }
        [XmlElement("ScreenMenuItem", typeof(ScreenMenuItem))]
        public ScreenMenuItemCollection ScreenMenuItems
        {
            get
            {
                return (ScreenMenuItemCollection)_screenMenuItems;
            }
        }
        /// <summary>
        /// Satisfies ICustomizationContainer by exposing the line list as the generic child
        /// collection.
        /// </summary>
        [XmlIgnore()]
        public CustomizationCollection ContainerCollection
        {
            get
            {
                return ScreenMenuItems;
            }
        }
        [XmlAttribute()]
        public int StartLine
        {
            get
            {
                return _startLine;
            }
            set
            {
                // Any int is accepted; only a different value bumps the revision.
                if (_startLine != value)
                {
                    _startLine = value;
                    UpdateRevision();
                }
            }
        }

        /// <summary>
        /// Narrows the base Parent to MenuGroup; the cast throws for any other parent type.
        /// </summary>
        [XmlIgnore()]
        public new MenuGroup Parent
        {
            get
            {
                return (MenuGroup)base.Parent!;
            }
            set
            { base.Parent = value; }
        }

        public override void SetIsModified()
        {
            // Reports the change under the ScreenMenus category; a menu without a parent does
            // nothing.
            if (Parent != null)
                Parent.SetModifiedItems(MenuGroup.ItemsCollection.ScreenMenus);
        }

        /// <summary>
        /// Reading gives the current line count; writing resizes the list at its end.
        /// </summary>
        public int NumLines
        {
            get
            {
                return ScreenMenuItems!.Count;
            }
            set
            {
                // With 22 lines, setting 10 gives diff -12 and removes the 12 items from index 10
                // on. Setting 25 gives diff 3 and appends three blank lines. Setting 22 changes
                // nothing.
                int diff = value - ScreenMenuItems!.Count;
                if (diff < 0)
                    ScreenMenuItems.RemoveRange(value, ScreenMenuItems.Count - value);
                if (diff > 0)
                {
                    for (int i = 0; i < diff; i++)
                    {
                        AddBlankLine();
                    }
                }
            }
        }

        public void AddBlankLine()
        {
            // The new item's constructor appends it to this menu's lines.
            _ = new ScreenMenuItem(this);
        }

        /// <summary>
        /// Replace the contents of this with the contents of screen menu
        /// </summary>
        /// <param name="sourceMenu" />
        public void Replace(ScreenMenu sourceMenu)
        {
            // A null source leaves this menu untouched.
            if (sourceMenu == null)
                return;

            Aliases.Clear();
            foreach (string str in sourceMenu.Aliases)
            {
                Aliases.Add(str);
            }
            Name = sourceMenu.Name;
            Description = sourceMenu.Description;
            // StartLine is copied along with the text values. ElementID is replaced only when it
            // differs ignoring case.
            StartLine = sourceMenu.StartLine;
            if (!Util.IsEqualNoCase(ElementID, sourceMenu.ElementID))
                ElementID = sourceMenu.ElementID;

            // Lines are cleared, not copied, so NumLines reads 0 afterwards.
            ScreenMenuItems.Clear();
        }
        internal override void PostProcess(ElementBase smr)
        {
            // Requires smr to be a MenuGroup, or the cast throws.
            base.PostProcess((MenuGroup)smr);

            // Creates an empty collection when none exists, so the loop has a list to walk.
            if (ScreenMenuItems == null)
                _screenMenuItems = new ScreenMenuItemCollection(this);
            foreach (CustomizationElement item in ScreenMenuItems!)
            {
                item.PostProcess(this);
            }

            //ensure any XlateStrings are referenced for reverse-lookup 
            UIDTable uidTable = CustomizationSection.UIDTable;
            uidTable.PostProcessXlateString(_description);
            uidTable.PostProcessXlateString(_name);
        }
        internal override string GetUIDPrefix()
        {
            // Element IDs of screen menus start with SM followed by UserPrefix().
            return "SM" + UserPrefix();
        }

        public override void FillPropertyBag(IPropertyBag bag)
        {
            bag.AddProperty(this, "Name",
                LocalAPIResources.GetString("PROP_Name_Name"),
                typeof(string),
                Util.PROP_CAT_General,
                LocalAPIResources.GetString("PROP_Description_ScreenMenu_Name"),
                this.Name);
            //description of this element for user
            string elementDisplayName = LocalAPIResources.GetString("NAME_ScreenMenu");
            // The description is a localized format string filled with this element kind's display
            // name.
            string desc = string.Format(LocalAPIResources.GetString("PROP_DESC_Description"), 
                elementDisplayName);
            bag.AddProperty(this, "Description",
                LocalAPIResources.GetString("PROP_Name_Description"),
                typeof(string),
                Util.PROP_CAT_General,
                desc,
                this.Description);
            // StartLine is offered as an int, with NumberErrorReflector as its converter.
            bag.AddProperty(this, "StartLine",
                LocalAPIResources.GetString("PROP_Name_Start_line"),
                typeof(int),
                Util.PROP_CAT_Appearance,
                LocalAPIResources.GetString("PROP_Description_Start_line"),
                this.StartLine,
                "",
                PropertyConverters.NumberErrorReflector);
            // Reports the current line count under the NumLines property name.
            bag.AddProperty(this, "NumLines",
                LocalAPIResources.GetString("PROP_Name_ScreenMenu_NoLines"),
                typeof(int),
                Util.PROP_CAT_Appearance,
                LocalAPIResources.GetString("PROP_Description_ScreenNoLines"),
                this.NumLines);

            //description of this element for user
            desc = string.Format(LocalAPIResources.GetString("PROP_Description_Aliases"),
                elementDisplayName);
            bag.AddProperty(this, "Aliases",
                LocalAPIResources.GetString("PROP_Name_Aliases"),
                CustomizationSection.ReadOnly ? typeof(string) : typeof(string[]),
                Util.PROP_CAT_Advanced,
                desc,
                this.Aliases,
                "Autodesk.AutoCAD.Customization.AliasEditor",
                PropertyConverters.StringCollectionConverter);

            // Only when IsQuadatorBldEnv is true and mDiffs is non-null: adds one internal boolean
            // property per modification, labelled with its menu group display name and initialised
            // to true.
            if (CustomizationSection.IsQuadatorBldEnv() && ((CustomizationSection)CustomizationSection).mDiffs != null)
            {
                //elements to add
                foreach (CustomizationModification mod in ((CustomizationSection)CustomizationSection).mDiffs!)
                {
                    bag.AddProperty(this, "",
                        mod.MenuGroupDisplayName,
                        typeof(bool),
                        Util.PROP_CAT_Internal,
                        "Is this Screen Menu available in " + mod.MenuGroupName + " products?",
                        true,
                        "",
                        PropertyConverters.LocalizedBooleanConverter);
                }
            }
        }
    }
}
