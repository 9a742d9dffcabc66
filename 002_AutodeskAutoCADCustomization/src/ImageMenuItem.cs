/*
 * Represents one entry of an ImageMenu: an optional menu macro reference, a display name, and the
 * slide library and slide name shown for the entry. An item without a macro ID counts as a blank
 * line, and the constructors give blank lines no name. Constructing an item is also what attaches
 * it: the constructors place it in the parent's ImageMenuItems list, inserting at a valid index or
 * else appending. The copy constructor is the exception, stopping early on a null source. Name is
 * kept as an XlateString, and PostProcess fills a missing name from the referenced macro.
 */
using System;
using System.Xml;
using System.Xml.Serialization;
namespace Autodesk.AutoCAD.Customization
{
    [XmlTypeAttribute()]
    public class ImageMenuItem : CustomizationReference
    {
        XlateString _name;
        string m_slideLibrary;
        string m_slideName;
        /// <summary>
        /// Leaves the item without a parent and adds it to no list.
        /// </summary>
        internal ImageMenuItem() :
            base(null)
        { }
        public ImageMenuItem(ImageMenu parent) : this(parent, null)
        { }
        public ImageMenuItem(ImageMenu parent, MenuMacro? menuMacro) :
            this(parent, menuMacro, null, null, null, -1)
        { }
        public ImageMenuItem(ImageMenu parent, MenuMacro? menuMacro, int index) :
                this(parent, menuMacro, null, null, null, index)
        { }
        public ImageMenuItem(ImageMenu parent, MenuMacro? menuMacro, string slideName, string slideLibrary) :
            this(parent, menuMacro, null, slideName, slideLibrary, -1)
        { }
        public ImageMenuItem(ImageMenu parent, MenuMacro? menuMacro, string slideName, string slideLibrary, int index) :
            this(parent, menuMacro, null, slideName, slideLibrary, index)
        { }

        /// <param name="menuMacro">Initial macro, or null</param>
        /// <param name="slideName">Slide to display</param>
        /// <param name="index">Index location, or -1 to append</param>
        public ImageMenuItem(ImageMenu parent, MenuMacro? menuMacro, string? name, string slideName, string slideLibrary, int index):
            base(parent, menuMacro == null ? null : menuMacro?.ElementID)
        {
            // BlankLine reads MacroID, which at this point reflects the ID passed to the base
            // constructor. A null menuMacro therefore sets no name, and a null name falls back to
            // the macro's own name.
            if (!BlankLine)
            {
                if (name == null)
                    Name = menuMacro?.macro.Name;
                else
                    Name = name;
            }

            // Each slide setter bumps the revision only if the value actually changes.
            SlideName = slideName;
            SlideLibrary = slideLibrary;
            // For example, with two existing items, index 0 or 1 inserts at that position, while 2
            // or -1 appends.
            if ((index > -1) && (index < Parent.ImageMenuItems.Count))
                Parent.ImageMenuItems.Insert(index, this);
            else
                Parent.ImageMenuItems.Add(this);
        }

        public ImageMenuItem(ImageMenu parent, ImageMenuItem imageMenuItem, int index) :
            base(parent)
        {
            // A null source returns here, so the item gets no slide data and is not added to the
            // parent's list.
            if (imageMenuItem == null)
                return;

            if (!imageMenuItem.BlankLine)
            {
                // The copy points at the ElementID of the macro returned by CloneMenuMacro, not at
                // the source item's macro.
                MenuMacro clonedMacro = CustomizationSection.CloneMenuMacro(imageMenuItem.MenuMacroReference, false);
                MacroID = clonedMacro.ElementID;
                Name = imageMenuItem.Name;
            }
            SlideName = imageMenuItem.SlideName;
            SlideLibrary = imageMenuItem.SlideLibrary;
            if ((index > -1) && (index < Parent.ImageMenuItems.Count))
                Parent.ImageMenuItems.Insert(index, this);
            else
                Parent.ImageMenuItems.Add(this);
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
        /// (don't use)Internal, for Serialization only.
        /// </summary>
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
        [XmlAttribute()]
        public string? SlideLibrary
        {
            set
            {
                if (m_slideLibrary != value)
                {
                    m_slideLibrary = value;
                    UpdateRevision();
                }
            }
            get
            {
                return m_slideLibrary;
            }
        }
        [XmlAttribute()]
        public string? SlideName
        {
            get
            {
                return m_slideName;
            }

            set
            {
                if (m_slideName != value)
                {
                    m_slideName = value;
                    UpdateRevision();
                }
            }
        }
        [XmlIgnore()]
        public new ImageMenu Parent
        {
            get
            {
                return (ImageMenu)base.Parent!;
            }
            set
            { base.Parent = value; }
        }

        public override void Replace(CustomizationElement? item)
        {
            // Any argument that is not an ImageMenuItem, null included, throws
            // InvalidCastException. Slides, macro ID and element ID are then copied, but the name
            // is not.
            if (item is not ImageMenuItem)
                throw new System.InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));

            ImageMenuItem newItem = (ImageMenuItem)item;
            SlideName = newItem.SlideName;
            SlideLibrary = newItem.SlideLibrary;
            MacroID = newItem.MacroID;
            if (!Util.IsEqualNoCase(ElementID, newItem.ElementID))
                ElementID = newItem.ElementID;
        }

        internal override void PostProcess(ElementBase obj)
        {
            // Requires obj to be an ImageMenu. A missing name is filled from the referenced macro
            // through the Name setter, which also bumps the revision.
            base.PostProcess((ImageMenu)obj);
            if (Name == null && MenuMacroReference != null)
                Name = MenuMacroReference.macro.Name;
        }

        internal override string GetUIDPrefix()
        {
            // Element IDs of image menu items start with IMI followed by UserPrefix().
            return "IMI" + UserPrefix();
        }
        public override void FillPropertyBag(IPropertyBag bag)
        {
            // Blank lines expose only the two slide properties; items with a macro also get Name
            // and the shared properties from addProperties.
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

            bag.AddProperty(this, "SlideLibrary",
                LocalAPIResources.GetString("PROP_Name_Slide_library"),
                typeof(string),
                Util.PROP_CAT_Slide,
                LocalAPIResources.GetString("PROP_Description_Slide_library"),
                this.SlideLibrary);
            bag.AddProperty(this, "SlideName",
                LocalAPIResources.GetString("PROP_Name_Slide_name"),
                typeof(string),
                Util.PROP_CAT_Slide,
                LocalAPIResources.GetString("PROP_Description_Slide_name"),
                this.SlideName);
        }
    }
}
