/*
 * Keeps the ImageMenuItems of one ImageMenu in a typed list, rejecting any other type in
 * OnValidate. Add skips duplicates except while a customization file is being parsed. Clone builds
 * an item for the owning ImageMenu and marks the collection modified only when an item was
 * actually created.
 */
using System;

namespace Autodesk.AutoCAD.Customization
{
    #region ImageMenuItemCollection
    /// <summary>
    /// collection of ImageMenuItems
    /// </summary>
    public class ImageMenuItemCollection : CustomizationCollection
    {
        /// <summary>
        /// Hides the base Owner with a cast; it is null when the owner is not an ImageMenu, and
        /// that null is what Clone passes on.
        /// </summary>
        protected new ImageMenu Owner { get { return base.Owner as ImageMenu; } }

        // constructors
        internal ImageMenuItemCollection(CustomizationElement owner) : base( owner ) {}
        internal ImageMenuItemCollection(CustomizationElement owner, CustomizationCollection nodes) : base(owner)
        {
            // The foreach casts each node to ImageMenuItem, so a node of any other type throws
            // during construction.
            foreach (ImageMenuItem item in nodes)
            {
                List.Add(item);
            }
        }

        protected override void OnValidate(object value)
        {
            base.OnValidate(value);

            if( !(value is ImageMenuItem) )
            {
                throw new InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));
            }
        }

        #region Public methods and properties

        /// <summary>
        /// Add an imageMenuItem, 
        /// </summary>
        /// <param name="imageMenuItem"></param>
        /// <remarks>the Parent of the menu will be set</remarks>
        public void Add(ImageMenuItem imageMenuItem)
        {
            // Outside parsing, an item already in the list (by List.Contains) is skipped silently.
            // During parsing, duplicates are kept as read.
            if (! CustomizationSection.IsParsing && Contains(imageMenuItem))
                return;

            // base.OnInsert receives the index the item is about to occupy, which is the current
            // Count, before the append.
            base.OnInsert(List.Count, imageMenuItem);
            List.Add(imageMenuItem);
        }

        /// <summary>
        /// Remove the imageMenuItem at the specified position
        /// </summary>
        /// <param name="index"></param>
        public void Remove(int index)
        {
            List.RemoveAt(index);
        }

        /// <summary>
        /// Remove the imagemenuItem
        /// </summary>
        /// <param name="element"></param>
        public void Remove(ImageMenuItem element)
        {
            if (List.Contains(element))
            {
                List.Remove(element);
            }
        }

        public new ImageMenuItem this[int index]
        {
            get { return (ImageMenuItem)List[index]; }
            set { List[index] = value; }
        }

        public void Insert(int index, ImageMenuItem value)
        {
            List.Insert(index, value);
        }

        public int IndexOf(ImageMenuItem value)
        {
            return List.IndexOf(value);
        }

        public bool Contains(ImageMenuItem value)
        {
            return List.Contains(value);
        }

        public void CopyTo(ImageMenuItem[] array, int index)
        {
            List.CopyTo(array, index);
        }

        public ImageMenuItem Clone(ImageMenuItem sourceMenuItem, ImageMenuItem insertBefore)
        {
            int index = -1;
            ImageMenuItem cloned = null;

            if (insertBefore != null)
            {
                index = IndexOf(insertBefore);
                // If insertBefore is given but not in this list, nothing is cloned and null comes
                // back. ImageMenuCollection.Clone handles this case differently and still clones
                // with index -1.
                if (index != -1)
                    cloned = new ImageMenuItem(Owner, sourceMenuItem, index);
            }
            else
            {
                cloned = new ImageMenuItem(Owner, sourceMenuItem, -1);
            }

            if (cloned != null)
            {
                // Only a real clone marks the collection modified, so a failed lookup leaves it
                // untouched.
                OnModified();
            }

            return cloned;
        }
        #endregion
    }
    #endregion
}
