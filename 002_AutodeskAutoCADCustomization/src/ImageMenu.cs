/*
 * Models an image menu inside a MenuGroup. An image menu holds a title, an optional description,
 * aliases and an ordered list of ImageMenuItem entries. The public constructors all end in
 * ConstructorGuts, which builds the empty item list, sets the text values and aliases, and then
 * registers the menu in its parent's ImageMenus list, so the parent must be usable during
 * construction. Title and description are stored as XlateString fields. The public string
 * properties bump the revision when a value changes, while the Serialized properties write the
 * fields directly for XML. After loading, PostProcess walks the items and registers the strings
 * with the UID table, and FillPropertyBag exposes the editable values.
 */
using System;
using System.Xml;
using System.Xml.Serialization;
namespace Autodesk.AutoCAD.Customization
{
    [XmlTypeAttribute()]
    public class ImageMenu :  CustomizationElement, ICustomizationContainer
    {
        /// <summary>
        /// Alias list owned by this menu. The Aliases getter recreates it if it is ever null.
        /// </summary>
        [XmlElement("Alias", typeof(string))]
        AliasCollection _aliases;
        XlateString _dialogTitle;
        XlateString _description;
        ImageMenuItemCollection _imageMenuItems;

        /// <summary>
        /// Leaves the element without a parent and registers it in no list; it only creates empty
        /// item and alias collections.
        /// </summary>
        internal ImageMenu() : base(null)
        {
            _imageMenuItems = new ImageMenuItemCollection(this);
            _aliases = new AliasCollection(this);
        }
        /// <summary>
        /// Creates a menu whose generated title matches no sibling image menu in the parent.
        /// </summary>
        public ImageMenu(MenuGroup parent) : base(parent)
        {
            bool foundUnique = false;
            string DialogTitle = null;
            string Description = null;

            //instead of building own createImageMenu command, create 
            //unique name here
            Description = LocalAPIResources.GetString("CSTW_DefaultIMName");
            // Tries suffixes 1, 2, 3 and so on in turn. If the resource text is B and siblings are
            // titled B1 and B2, the loop rejects both and settles on B3. The comparison is exact
            // and case-sensitive. Parent can be read here because base(parent) has already run.
            int i = 1;
            while (!foundUnique)
            {
                DialogTitle = Description + i.ToString();
                foundUnique = true;
                foreach (ImageMenu im in Parent.ImageMenus)
                {
                    if (DialogTitle == im.DialogTitle)
                    {
                        foundUnique = false;
                        break;
                    }
                }
                i++;
            }
            // No description and no aliases are given, and -1 appends the menu to the end of the
            // parent's list.
            ConstructorGuts(DialogTitle, null, null, -1);
        }
        public ImageMenu(MenuGroup parent, string dialogTitle) : this(parent, dialogTitle, null, null)
        { }

        public ImageMenu(MenuGroup parent, string dialogTitle, System.Collections.Specialized.StringCollection aliases) : this(parent, dialogTitle, null, aliases)
        { }

        /// <summary>
        /// Wraps the caller's string aliases in an AliasCollection owned by this menu before
        /// handing it on; the two shorter title-taking constructors chain here.
        /// </summary>
        public ImageMenu(MenuGroup parent, string dialogTitle, string description, System.Collections.Specialized.StringCollection? aliases) : base(parent)
        {
            AliasCollection aliasList = new AliasCollection(this, aliases);
            ConstructorGuts(dialogTitle, description, aliasList, -1);
        }
        public ImageMenu(ImageMenu imageIn, MenuGroup parent) :
            this(imageIn, parent, -1)
        { }
        /// <summary>
        /// Copy constructor: takes title, description and aliases from imageIn, but not its items,
        /// and places the new menu at index in the given parent.
        /// </summary>
        public ImageMenu(ImageMenu imageIn, MenuGroup parent, int index) : base(parent)
        {
            ConstructorGuts(imageIn.DialogTitle,
                            imageIn.Description,
                            imageIn.Aliases,
                            index);
        }
        /// <summary>
        /// Shared tail of the public constructors. An index out of range falls back to appending.
        /// For example, with three menus already in the parent, index 1 inserts at position 1,
        /// while index 3 or -1 appends at the end.
        /// </summary>
        private void ConstructorGuts(string dialogTitle, string? description, AliasCollection? aliasList, int index)
        {
            _imageMenuItems = new ImageMenuItemCollection(this);
            DialogTitle = dialogTitle;
            Description = description;
            // Builds a new AliasCollection around aliasList rather than keeping the passed object
            // itself.
            _aliases = new AliasCollection(this, aliasList);
            if ((index > -1) && (index < Parent.ImageMenus.Count))
                Parent.ImageMenus.Insert(index, this);
            else
                Parent.ImageMenus.Add(this);
        }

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
        /// Name of object
        /// </summary>
        [XmlIgnore()]
        public string? DialogTitle
        {
            get
            {
                return XlateString.ToString(_dialogTitle);
            }
            set
            {
                // Compares against the current text, so assigning an unchanged value neither
                // replaces the XlateString nor bumps the revision.
                if (value != DialogTitle)
                {
                    _dialogTitle = XlateString.Assign(this, _dialogTitle, value);
                    UpdateRevision();
                }
            }
        }

        /// <summary>
        /// XML-facing view of the raw XlateString; its setter skips both the change check and
        /// UpdateRevision.
        /// </summary>
        [XmlElement("DialogTitle")]
        internal XlateString? SerializedDialogTitle
        {
            get
            {
                return _dialogTitle;
            }
            set
            {
                _dialogTitle = value;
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
        [XmlElement("ImageMenuItem", typeof(ImageMenuItem))]
        public ImageMenuItemCollection ImageMenuItems
        {
            get
            {
                return (ImageMenuItemCollection)_imageMenuItems;
            }
        }
        /// <summary>
        /// Satisfies ICustomizationContainer by exposing the item list as the generic child
        /// collection.
        /// </summary>
        [XmlIgnore()]
        public CustomizationCollection ContainerCollection
        {
            get
            {
                return ImageMenuItems;
            }
        }

        /// <summary>
        /// Narrows the base Parent to MenuGroup; the cast throws if the base parent is some other
        /// element type.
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

        /// <summary>
        /// Reports the change to the parent under the ImageMenus category; a menu without a parent
        /// does nothing.
        /// </summary>
        public override void SetIsModified()
        {
            if (Parent != null)
                Parent.SetModifiedItems(MenuGroup.ItemsCollection.ImageMenus);
        }
        /// <summary>
        /// The new item's constructor adds it to this menu's item list, so the discarded reference
        /// is enough.
        /// </summary>
        public void AddBlankLine()
        {
            _ = new ImageMenuItem(this);
        }

        /// <summary>
        /// Replace the contents of this with the contents of image menu
        /// </summary>
        /// <param name="imageIn" />
        public void Replace(ImageMenu imageIn)
        {
            // A null source leaves this menu untouched.
            if (imageIn == null)
                return;
            Aliases.Clear();
            foreach (string str in imageIn.Aliases)
            {
                Aliases.Add(str);
            }
            DialogTitle = imageIn.DialogTitle;
            Description = imageIn.Description;

            // ElementID is reassigned only when it differs ignoring case, so an ID that differs
            // only in letter case is kept.
            if (!Util.IsEqualNoCase(ElementID, imageIn.ElementID))
                ElementID = imageIn.ElementID;

            // Items are emptied, not copied, so after Replace this menu holds no items at all.
            ImageMenuItems.Clear();
        }
        /// <summary>
        /// Requires smr to be a MenuGroup, or the cast throws. Each child item is post-processed
        /// with this menu as its parent before both XlateStrings are handed to the section's UID
        /// table.
        /// </summary>
        internal override void PostProcess(ElementBase smr)
        {
            base.PostProcess((MenuGroup)smr);

            foreach (CustomizationElement item in ImageMenuItems)
            {
                item.PostProcess(this);
            }

            UIDTable uidTable = CustomizationSection.UIDTable;
            uidTable.PostProcessXlateString(_description);
            uidTable.PostProcessXlateString(_dialogTitle);
        }
        internal override string GetUIDPrefix()
        {
            // Element IDs of image menus start with IM followed by UserPrefix().
            return "IM" + UserPrefix();
        }
        public override void FillPropertyBag(IPropertyBag bag)
        {
            bag.AddProperty(this, "DialogTitle",
                LocalAPIResources.GetString("PROP_Name_Name"),
                typeof(string),
                Util.PROP_CAT_General,
                LocalAPIResources.GetString("PROP_Description_ImageMenu_Name"),
                this.DialogTitle);
            //description of this element for user
            string elementDisplayName = LocalAPIResources.GetString("NAME_ImageTileMenu");
            // The description text is a localized format string filled with this element kind's
            // display name.
            string desc = string.Format(LocalAPIResources.GetString("PROP_DESC_Description"),
                elementDisplayName);
            bag.AddProperty(this, "Description",
                LocalAPIResources.GetString("PROP_Name_Description"),
                typeof(string),
                Util.PROP_CAT_General,
                desc,
                this.Description);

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
                        "Is this Image Menu available in " + mod.MenuGroupName + " products?",
                        true,
                        "",
                        PropertyConverters.LocalizedBooleanConverter);
                }
            }
        }
    }
}
