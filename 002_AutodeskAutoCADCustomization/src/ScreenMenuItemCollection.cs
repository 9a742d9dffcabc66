/*
 * Keeps the ScreenMenuItems of one ScreenMenu in a typed list, with the same duplicate, validation
 * and clone rules as the other menu item collections. It adds RemoveRange, which deletes an
 * inclusive span of positions. The span's bounds may come in either order and may fall outside the
 * list.
 */
using System;

namespace Autodesk.AutoCAD.Customization
{
    #region ScreenMenuItemCollection
    /// <summary>
    /// collection of ScreenMenuItems
    /// </summary>
    public class ScreenMenuItemCollection : CustomizationCollection
    {
        /// <summary>
        /// Returns null when the owner is not a ScreenMenu; Clone passes this value to each new
        /// item.
        /// </summary>
        protected new ScreenMenu Owner { get { return base.Owner as ScreenMenu; } }

        // constructors
        internal ScreenMenuItemCollection(CustomizationElement owner) : base( owner ) {}
        internal ScreenMenuItemCollection(CustomizationElement owner, CustomizationCollection nodes) : base(owner)
        {
            // Each node is cast to ScreenMenuItem, so a foreign type in nodes throws here.
            foreach (ScreenMenuItem item in nodes)
            {
                List.Add(item);
            }
        }

        protected override void OnValidate(object value)
        {
            base.OnValidate(value);

            if( !(value is ScreenMenuItem) )
            {
                throw new InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));
            }
        }

        #region Public methods and properties

        /// <summary>
        /// Add an screenMenuItem, 
        /// </summary>
        /// <param name="screenMenuItem">menu item to add</param>
        /// <remarks>the Parent of the menu will be set</remarks>
        public void Add(ScreenMenuItem screenMenuItem)
        {
            // Duplicates are dropped only outside parsing; while CustomizationSection.IsParsing is
            // set, every item read is appended.
            if (! CustomizationSection.IsParsing && Contains(screenMenuItem))
                return;

            base.OnInsert(List.Count, screenMenuItem);
            List.Add(screenMenuItem);
        }

        /// <summary>
        /// Remove the screenMenuItem at the specified position
        /// </summary>
        /// <param name="index">zero-based index of the item to be removed</param>
        public void Remove(int index)
        {
            List.RemoveAt(index);
        }

        /// <summary>
        /// Remove the screenMenu
        /// </summary>
        /// <param name="element">the menu item to be removed</param>
        public void Remove(ScreenMenuItem element)
        {
            if (List.Contains(element))
            {
                List.Remove(element);
            }
        }

        public new ScreenMenuItem this[int index]
        {
            get { return (ScreenMenuItem)List[index]; }
            set { List[index] = value; }
        }

        public void Insert(int index, ScreenMenuItem value)
        {
            List.Insert(index, value);
        }

        public int IndexOf(ScreenMenuItem value)
        {
            return List.IndexOf(value);
        }

        public bool Contains(ScreenMenuItem value)
        {
            return List.Contains(value);
        }

        public void CopyTo(ScreenMenuItem[] array, int index)
        {
            List.CopyTo(array, index);
        }

        public ScreenMenuItem Clone(ScreenMenuItem sourceMenuItem, ScreenMenuItem insertBefore)
        {
            int index = -1;
            ScreenMenuItem cloned = null;

            if (insertBefore != null)
            {
                index = IndexOf(insertBefore);
                // An insertBefore that is not found yields no clone and a null result, and
                // OnModified is not raised.
                if (index != -1)
                    cloned = new ScreenMenuItem(Owner, sourceMenuItem, index);
            }
            else
            {
                cloned = new ScreenMenuItem(Owner, sourceMenuItem, -1);
            }

            if (cloned != null)
            {
                OnModified();
            }

            return cloned;
        }
        public void RemoveRange(int startIndex, int endIndex)
        {
            int start, end;

            // The bounds are normalized so that start <= end. Both ends are inclusive.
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

            // The loop removes from the highest index downward, so lower indexes stay valid. It is
            // clamped to 0..Count-1. For example, with 5 items, RemoveRange(3, 1) removes indexes
            // 3, 2 and 1, leaving the old items 0 and 4. With 4 items, RemoveRange(-2, 10) removes
            // indexes 3 through 0. On an empty list the start index is -1, so nothing runs.
            for( int i = Math.Min(end, List.Count - 1); i >= Math.Max(start, 0) ; i-- )
                List.RemoveAt(i);
        }
        #endregion
    }
    #endregion
}
