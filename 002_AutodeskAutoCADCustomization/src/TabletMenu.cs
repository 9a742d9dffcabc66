/*
 * Models a digitizer tablet menu as a grid of cells, where each cell is a TabletMenuItem that
 * either refers to a macro by ID or is blank. Each constructor that takes a parent ends by
 * inserting the new object into that parent's ordered collection. After loading, PostProcess fills
 * in any missing collections and hands the menu down to each of its items. Changing Rows or
 * Columns updates the revision, and SetIsModified reports tablet-menu changes to the parent menu
 * group.
 */
using System;
using System.Collections.Specialized;
using System.Xml.Serialization;

namespace Autodesk.AutoCAD.Customization
{
    /// <summary>
    /// A digitizer tablet menu: rows by columns of cells, each a TabletMenuItem that runs a macro
    /// or is blank. Its aliases name it (TABLET1..4).
    /// </summary>
    [XmlType]
    public class TabletMenu : CustomizationElement, ICustomizationContainer
    {
        private AliasCollection _aliases;
        private TabletMenuItemCollection _items;
        private int _rows;
        private int _columns;
        private int _tabletArea;

        /// <summary>
        /// Creates a menu with no parent and empty collections, and does not add itself to any menu
        /// group.
        /// </summary>
        internal TabletMenu() : base(null)
        {
            _items = new TabletMenuItemCollection(this);
            _aliases = new AliasCollection(this);
        }

        public TabletMenu(MenuGroup parent, StringCollection aliasList) : this(parent, aliasList, -1) { }

        public TabletMenu(MenuGroup parent, StringCollection aliasList, int index) : base(parent)
        {
            _items = new TabletMenuItemCollection(this);
            _aliases = new AliasCollection(this, aliasList);
            // Registration comes last so the menu is fully set up before it becomes visible in
            // Parent.TabletMenus.
            AddTo(index);
        }

        /// <summary>A copy of a tablet menu's layout and aliases (its items are cloned by the caller).</summary>
        public TabletMenu(TabletMenu source, MenuGroup parent, int index) : base(parent)
        {
            _items = new TabletMenuItemCollection(this);
            _aliases = new AliasCollection(this, source.Aliases);
            _rows = source._rows;
            _columns = source._columns;
            // Copies the raw stored area, so a source with zero stored area still derives its area
            // from rows times columns in the copy.
            _tabletArea = source._tabletArea;
            AddTo(index);
        }

        private void AddTo(int index)
        {
            // With three menus, index 1 inserts at position 1, while index 3, -1 or -5 appends at
            // the end.
            if (index > -1 && index < Parent.TabletMenus.Count)
                Parent.TabletMenus.Insert(index, this);
            else
                Parent.TabletMenus.Add(this);
        }

        [XmlElement("Alias", typeof(string))]
        public AliasCollection Aliases
        {
            get { return _aliases; }
        }

        [XmlElement("TabletMenuItem", typeof(TabletMenuItem))]
        public TabletMenuItemCollection TabletMenuItems
        {
            get { return _items; }
        }

        [XmlIgnore]
        public CustomizationCollection ContainerCollection
        {
            get { return TabletMenuItems; }
        }

        [XmlAttribute]
        public int Rows
        {
            get { return _rows; }
            set
            {
                // Assigning the current value leaves the revision unchanged.
                if (_rows != value)
                {
                    _rows = value;
                    UpdateRevision();
                }
            }
        }

        [XmlAttribute]
        public int Columns
        {
            get { return _columns; }
            set
            {
                if (_columns != value)
                {
                    _columns = value;
                    UpdateRevision();
                }
            }
        }

        /// <summary>The number of cells the menu area holds: as read from the file, else rows times columns.</summary>
        [XmlAttribute]
        public int TabletArea
        {
            // A stored value of zero or less falls back to the product: with nothing stored, 4
            // rows and 25 columns give 100, while a stored 50 returns 50 whatever the rows and
            // columns are.
            get { return _tabletArea > 0 ? _tabletArea : _rows * _columns; }
            set { _tabletArea = value; }
        }

        [XmlIgnore]
        public new MenuGroup Parent
        {
            get { return (MenuGroup)base.Parent; }
            set { base.Parent = value; }
        }

        /// <summary>Adds a blank cell at the end.</summary>
        public void AddBlankLine()
        {
            // The item constructor appends itself to this menu's items, so the new object need not
            // be kept.
            new TabletMenuItem(this, (MenuMacro)null);
        }

        public override void SetIsModified()
        {
            // A menu without a parent reports nothing.
            if (Parent != null)
                Parent.SetModifiedItems(MenuGroup.ItemsCollection.TabletMenus);
        }

        internal override void PostProcess(ElementBase parent)
        {
            // Throws InvalidCastException if the parent is not a MenuGroup.
            base.PostProcess((MenuGroup)parent);
            // Collections left null after loading are replaced with empty ones, so the loop below
            // and later callers can enumerate them.
            if (_items == null)
                _items = new TabletMenuItemCollection(this);
            if (_aliases == null)
                _aliases = new AliasCollection(this);
            // Each item is post-processed with this menu as its parent.
            foreach (CustomizationElement item in _items)
                item.PostProcess(this);
        }

        internal override string GetUIDPrefix()
        {
            return "TM" + UserPrefix();
        }
    }

    /// <summary>A cell of a tablet menu: the macro it runs, or blank.</summary>
    [XmlType]
    public class TabletMenuItem : CustomizationReference
    {
        internal TabletMenuItem() : base(null) { }

        /// <summary>A blank cell at the end of the menu.</summary>
        public TabletMenuItem(TabletMenu parent) : this(parent, (MenuMacro)null) { }

        public TabletMenuItem(TabletMenu parent, MenuMacro menuMacro) : this(parent, menuMacro, -1) { }

        public TabletMenuItem(TabletMenu parent, MenuMacro menuMacro, int index)
            : base(parent, menuMacro == null ? null : menuMacro.ElementID)
        {
            AddTo(index);
        }

        /// <summary>A copy of another cell, with a copy of its macro.</summary>
        public TabletMenuItem(TabletMenu parent, TabletMenuItem source, int index) : base(parent)
        {
            // A null or blank source produces a cell with no cloned macro; otherwise the cell
            // refers to a fresh copy of the source's macro instead of sharing it.
            if (source != null && !source.BlankLine)
                MacroID = CustomizationSection.CloneMenuMacro(source.MenuMacroReference, false).ElementID;
            AddTo(index);
        }

        private void AddTo(int index)
        {
            // Uses the same position rule as the menu's AddTo: an index outside the list appends
            // the cell.
            if (index > -1 && index < Parent.TabletMenuItems.Count)
                Parent.TabletMenuItems.Insert(index, this);
            else
                Parent.TabletMenuItems.Add(this);
        }

        /// <summary>True when the cell runs no macro.</summary>
        [XmlAttribute]
        public bool BlankLine
        {
            // Derived from the macro ID and has no setter, so a cell is blank exactly when it has
            // no macro ID.
            get { return MacroID == null; }
        }

        [XmlIgnore]
        public new TabletMenu Parent
        {
            get { return (TabletMenu)base.Parent; }
            set { base.Parent = value; }
        }

        public override void Replace(CustomizationElement item)
        {
            TabletMenuItem other = item as TabletMenuItem;
            // Any other element type is rejected, and a successful call copies only the macro ID,
            // keeping this cell's parent and position.
            if (other == null)
                throw new InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));
            MacroID = other.MacroID;
        }

        internal override string GetUIDPrefix()
        {
            return "TMI" + UserPrefix();
        }

        public override void FillPropertyBag(IPropertyBag bag)
        {
            // Blank cells add no properties to the bag.
            if (!BlankLine)
                addProperties(bag, false, true);
        }
    }
}
