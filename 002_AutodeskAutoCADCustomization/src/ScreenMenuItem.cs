/*
 * Represents one line of a ScreenMenu: an optional menu macro reference and a display name, where
 * having no macro ID makes the line blank. The constructors attach the new item to its parent's
 * ScreenMenuItems list, inserting at a valid index or else appending, and give blank lines no
 * name. The copy constructor returns early on a null source. Name is kept as an XlateString, and
 * PostProcess fills a missing name from the referenced macro.
 */
using System;
using System.Xml;
using System.Xml.Serialization;
namespace Autodesk.AutoCAD.Customization
{
    /// <summary>
    /// An item selectable from a screen menu
    /// </summary>
    [XmlTypeAttribute()]
    public class ScreenMenuItem : CustomizationReference
    {
        XlateString _name;
        /// <summary>
        /// Leaves the item without a parent and adds it to no list.
        /// </summary>
        internal ScreenMenuItem() :
            base(null)
        { }
        public ScreenMenuItem(ScreenMenu parent) : this(parent, null)
        { }
        public ScreenMenuItem(ScreenMenu parent, MenuMacro? menuMacro) :
            this(parent, menuMacro, -1)
        { }
        public ScreenMenuItem(ScreenMenu parent, MenuMacro? menuMacro, int index) :
            this(parent, menuMacro, null, index)
        { }

        /// <param name="menuMacro">Initial macro, or null</param>
        /// <param name="index">Index location, or -1 to append</param>
        public ScreenMenuItem(ScreenMenu parent, MenuMacro? menuMacro, string? name, int index) :
            base(parent, menuMacro == null ? null : menuMacro.ElementID)
        {
            // BlankLine depends on the ID just given to the base constructor. For a non-blank
            // line, a null name falls back to menuMacro.macro.Name.
            if (!BlankLine)
            {
                if (name == null)
                    Name = menuMacro.macro.Name;
                else
                    Name = name;
            }

            // With two lines present, index 0 or 1 inserts at that position, while 2 or -1
            // appends.
            if ((index > -1) && (index < Parent.ScreenMenuItems.Count))
                Parent.ScreenMenuItems.Insert(index, this);
            else
                Parent.ScreenMenuItems.Add(this);
        }

        public ScreenMenuItem(ScreenMenu parent, ScreenMenuItem screenMenuItem, int index) :
            base(parent)
        {
            // A null source returns here, leaving the item in no list.
            if (screenMenuItem == null)
                return;

            if (!screenMenuItem.BlankLine)
            {
                // The copy points at the ElementID of the macro returned by CloneMenuMacro, and
                // the source's name is copied.
                MenuMacro clonedMacro = CustomizationSection.CloneMenuMacro(screenMenuItem.MenuMacroReference, false);
                MacroID = clonedMacro.ElementID;
                Name = screenMenuItem.Name;
            }
            if ((index > -1) && (index < Parent.ScreenMenuItems.Count))
                Parent.ScreenMenuItems.Insert(index, this);
            else
                Parent.ScreenMenuItems.Add(this);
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
        [XmlAttribute()]
        public bool BlankLine
        {
            get
            {
                // Derived, not stored: true whenever the item has no macro ID.
                return MacroID == null;
            }
        }
        [XmlIgnore()]
        public new ScreenMenu Parent
        {
            get
            {
                return (ScreenMenu)base.Parent!;
            }
            set
            { base.Parent = value; }
        }

        public override void Replace(CustomizationElement? item)
        {
            // Any argument that is not a ScreenMenuItem, null included, throws
            // InvalidCastException. Only the macro ID and element ID are taken; the name stays as
            // it was.
            if (item is not ScreenMenuItem)
                throw new System.InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));

            ScreenMenuItem newItem = (ScreenMenuItem)item;
            MacroID = newItem.MacroID;
            if (!Util.IsEqualNoCase(ElementID, newItem.ElementID))
                ElementID = newItem.ElementID;
        }

        public override void FillPropertyBag(IPropertyBag bag)
        {
            // Blank lines add nothing to the bag.
            if (!BlankLine)
            {
                bag.AddProperty(this, "Name",
                    LocalAPIResources.GetString("PROP_Name_Name"),
                    typeof(string),
                    Util.PROP_CAT_Display_Name,
                    LocalAPIResources.GetString("PROP_Description_MenuItem_Name"),
                    this.Name);
                addProperties(bag, false, true);
            }
        }

        internal override void PostProcess(ElementBase obj)
        {
            // Requires obj to be a ScreenMenu. The missing name is written directly through
            // XlateString.Assign rather than the Name setter, so filling it does not call
            // UpdateRevision.
            base.PostProcess((ScreenMenu)obj);
            if (Name == null && MenuMacroReference != null)
                _name = XlateString.Assign(this, _name, MenuMacroReference.macro.Name);
        }

        internal override string GetUIDPrefix()
        {
            // Element IDs of screen menu lines start with SMI followed by UserPrefix().
            return "SMI" + UserPrefix();
        }
    }
}
