/*
 * Keeps the TabletMenuItems of one TabletMenu in a typed list, checked by OnValidate. Unlike its
 * image and screen counterparts, Insert clamps an index past the end and sets the inserted item's
 * Parent to the owning menu. InsertRange and RemoveRange build on Insert and RemoveAt to add or
 * delete consecutive runs of items. Clone creates items for the owner and raises OnModified only
 * when something was created.
 */
using System;
using System.Collections;

namespace Autodesk.AutoCAD.Customization
{
    #region TabletMenuItemCollection
    /// <summary>
    /// collection of TabletMenuItems
    /// </summary>
    public class TabletMenuItemCollection : CustomizationCollection
    {
        /// <summary>
        /// This cast gives null when the owner is not a TabletMenu, and Insert then sets
        /// item.Parent to that null.
        /// </summary>
        protected new TabletMenu Owner { get { return base.Owner as TabletMenu; } }

        // constructors
        internal TabletMenuItemCollection(CustomizationElement owner) : base( owner ) {}
        internal TabletMenuItemCollection(CustomizationElement owner, CustomizationCollection nodes) : base(owner)
        {
            // A node that is not a TabletMenuItem makes this cast throw.
            foreach (TabletMenuItem item in nodes)
            {
                List.Add(item);
            }
        }

        protected override void OnValidate(object value)
        {
            base.OnValidate(value);

            if( !(value is TabletMenuItem) )
            {
                throw new InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));
            }
        }

        #region Public methods and properties

        /// <summary>
        /// Add an tabletMenuItem, 
        /// </summary>
        /// <param name="tabletMenuItem">the item to be added</param>
        /// <remarks>the Parent of the menu will be set</remarks>
        public void Add(TabletMenuItem tabletMenuItem)
        {
            // While parsing, duplicates are accepted. Otherwise an item already in the list is
            // ignored.
            if (! CustomizationSection.IsParsing && Contains(tabletMenuItem))
                return;

            base.OnInsert(List.Count, tabletMenuItem);
            List.Add(tabletMenuItem);
        }

        /// <summary>
        /// Remove the tabletMenuItem at the specified position
        /// </summary>
        /// <param name="index">zero-based index of item to be removed</param>
        public void Remove(int index)
        {
            List.RemoveAt(index);
        }

        /// <summary>
        /// Remove the tabletMenu
        /// </summary>
        /// <param name="element">the item to be removed</param>
        public void Remove(TabletMenuItem element)
        {
            if (List.Contains(element))
            {
                List.Remove(element);
            }
        }

        public new TabletMenuItem this[int index]
        {
            get { return (TabletMenuItem)List[index]; }
            set { List[index] = value; }
        }

        public void Insert(int index, TabletMenuItem item)
        {
            // Only an index above Count is adjusted, to Count, which appends; a negative index is
            // passed through unchanged.
            if( index > List.Count )
                index = List.Count;

            List.Insert(index, item );
            // Parent is set after the insert succeeds, so an item that fails validation keeps its
            // old Parent.
            item.Parent = Owner;
        }

        public int IndexOf(TabletMenuItem item)
        {
            return List.IndexOf(item);
        }

        public bool Contains(TabletMenuItem item)
        {
            return List.Contains(item);
        }

        public void CopyTo(TabletMenuItem[] array, int index)
        {
            List.CopyTo(array, index);
        }

        public TabletMenuItem Clone(TabletMenuItem sourceMenuItem, TabletMenuItem insertBefore)
        {
            int index = -1;
            TabletMenuItem cloned = null;

            if (insertBefore != null)
            {
                index = IndexOf(insertBefore);
                // A missing insertBefore makes Clone return null without raising OnModified.
                if (index != -1)
                    cloned = new TabletMenuItem(Owner, sourceMenuItem, index);
            }
            else
            {
                cloned = new TabletMenuItem(Owner, sourceMenuItem, -1);
            }

            if (cloned != null)
            {
                OnModified();
            }

            return cloned;
        }

        /// <summary>
        /// Remove a range of items
        /// 
        /// start and end are inclusive
        /// so if you had 3 items and wanted to remove 
        /// the middle one, start=1, end=1
        /// </summary>
        /// <param name="startIndex"></param>
        /// <param name="endIndex"></param>
        public void RemoveRange(int startIndex, int endIndex)
        {
            int start, end;

            // After this swap, start <= end, and both bounds are inclusive.
            if( startIndex > endIndex )
            {
                start = endIndex;
                end = startIndex;
            }
            else
            {
                start = startIndex;
                end = endIndex;
            }

            // Clamped to the list and run from the top down so each RemoveAt leaves the remaining
            // indexes valid. With 3 items, RemoveRange(1, 1) removes only the middle item, and
            // RemoveRange(5, 0) removes all three.
            for( int i = Math.Min(end, List.Count - 1); i >= Math.Max(start, 0) ; i-- )
                List.RemoveAt(i);
        }

        public void InsertRange(int startIndex, ArrayList newItems)
        {
            // start advances only after a successful insert, so the items keep their relative
            // order with no gaps.
            int start = startIndex;

            for( int i = 0; i < newItems.Count; i++ )
            {
                TabletMenuItem item = newItems[i] as TabletMenuItem;
                // Entries that are not TabletMenuItems, including nulls, are skipped. For example,
                // with startIndex 2 and newItems [A, "x", B], A lands at 2 and B at 3. If
                // startIndex is past the end, Insert clamps each one to Count, so they are
                // appended in order.
                if( item != null )
                {
                    Insert(start, item);
                    start++;
                }
            }
        }

        #endregion
    }
    #endregion
}
