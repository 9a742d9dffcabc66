using System;
using System.Xml.Serialization;

namespace Autodesk.AutoCAD.Customization
{
    /// <summary>
    /// Holds the items of a toolbar. Clone assumes that Owner is a Toolbar.
    /// </summary>
    public class ToolbarItemCollection : CustomizationCollection
    {
        public ToolbarItemCollection(CustomizationElement owner) : base(owner)
        { }
        protected override void OnValidate(Object value)
        {
            base.OnValidate(value);
            if (!(value is ToolbarItemBase))
                throw new InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));
        }
        // Add: appends a ToolbarItemBase object
        public void Add(ToolbarItemBase toolbarItem)
        {
            // Outside parsing, an item that is already present is not added again. During parsing,
            // every item read is appended.
            if ((!CustomizationSection.IsParsing) && (Contains(toolbarItem)))
                return;

            OnInsert(List.Count, toolbarItem);
            List.Add(toolbarItem);
        }
        // RemoveAt: removes a ToolbarItemBase object
        public void Remove(int index)
        {
            List.RemoveAt(index);
        }
        // Remove: removes a ToolbarItemBase object
        public void Remove(ToolbarItemBase element)
        {
            if (List.Contains(element))
                List.Remove(element);
        }
        // Item: returns or sets a ToolbarItemBase object
        public ToolbarItemBase this[int index]
        {
            get { return ((ToolbarItemBase)List[index]); }
            set { List[index] = value; }
        }
        // Insert: inserts a ToolbarItemBase object at a given index
        public void Insert(int index, ToolbarItemBase value)
        {
            List.Insert(index, value);
        }
        // IndexOf: returns the index of a given ToolbarItem object
        public int IndexOf(ToolbarItemBase value)
        {
            return (List.IndexOf(value));
        }
        // Contains: returns true if this collection contains a given ToolbarItemBase object
        public bool Contains(ToolbarItemBase value)
        {
            return (List.Contains(value));
        }
        // CopyTo: copies the collection into an Array starting at a given index
        public void CopyTo(ToolbarItemBase[] array, int index)
        {
            List.CopyTo(array, index);
        }

        /// <summary>
        /// Copies a button, flyout or control into the owning toolbar before insertBefore. Any
        /// other item type returns null and makes no change.
        /// </summary>
        public ToolbarItemBase Clone(ToolbarItemBase sourceMenuItem,
                                    ToolbarItemBase insertBefore)
        {

            int index = -1;
            ToolbarItemBase retObj = null;
            if (insertBefore != null)
            {
                // If insertBefore is absent, or not in this collection, index stays at -1 and is
                // passed to the item constructor as it is.
                index = IndexOf(insertBefore);
            }

            if (sourceMenuItem is ToolbarButton)
            {
                retObj = new ToolbarButton((ToolbarButton)sourceMenuItem, (Toolbar)Owner, index);
            }
            else if (sourceMenuItem is ToolbarFlyout)
            {
                retObj = new ToolbarFlyout((ToolbarFlyout)sourceMenuItem, (Toolbar)Owner, index);
            }
            else if (sourceMenuItem is ToolbarControl)
            {
                retObj = new ToolbarControl((ToolbarControl)sourceMenuItem, (Toolbar)Owner, index);
            }

            // The collection is flagged as modified only when an item was actually created.
            if (retObj != null)
                OnModified();

            return (retObj);
        }
    }
}
