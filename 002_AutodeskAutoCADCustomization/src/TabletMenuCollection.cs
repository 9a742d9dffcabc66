using System;

namespace Autodesk.AutoCAD.Customization
{
    /// <summary>
    /// collection of TabletMenu
    /// </summary>
    public class TabletMenuCollection : MenuGroupItemsCollection
    {
        // constructors
        internal TabletMenuCollection() : base(null) {}
        /// <summary>
        /// The parameterless constructor leaves the owner null.
        /// </summary>
        internal TabletMenuCollection(MenuGroup owner) : base(owner) {}

        #region Public methods and properties

        /// <summary>
        /// Add an tabletMenu
        /// </summary>
        /// <param name="tabletMenu">the tabletMenu element to add</param>
        public void Add(TabletMenu tabletMenu)
        {
            List.Add( tabletMenu );
        }

        /// <summary>
        /// Remove the tabletMenu at the specified position
        /// </summary>
        /// <param name="index">zero-based index of the tablet group to be removed</param>
        public void Remove(int index)
        {
            List.RemoveAt(index);
        }

        /// <summary>
        /// Remove the specified TabletMenu from the collection
        /// </summary>
        /// <param name="element">the tablet group to be removed</param>
        public void Remove(TabletMenu element)
        {
            if (List.Contains(element))
            {
                List.Remove(element);
            }
        }


        public new TabletMenu this[int index]
        {
            get { return (TabletMenu)List[index]; }
            set { List[index] = value; }
        }


        public void Insert(int index, TabletMenu value)
        {
            List.Insert(index, value);
        }

        public int IndexOf(TabletMenu value)
        {
            return List.IndexOf(value);
        }

        public bool Contains(TabletMenu value)
        {
            return List.Contains(value);
        }

        public void CopyTo(TabletMenu[] array, int index)
        {
            List.CopyTo(array, index);
        }


        /// <summary>
        /// The clone action is ignored; tablet menus are always copied without a name check.
        /// </summary>
        public override CustomizationElement Clone(CustomizationElement source, CustomizationElement insertBefore, ref ContainerCloneAction action)
        {
            TabletMenu sourceTabletMenu = source as TabletMenu;
            TabletMenu insertMenu = insertBefore as TabletMenu;

            if (sourceTabletMenu == null)
                throw new InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));

            // An insertBefore of another type becomes null, so the copy goes where a missing
            // insertBefore puts it.
            return Clone(sourceTabletMenu, insertMenu);
        }

        public TabletMenu Clone(TabletMenu sourceTabletMenu, TabletMenu insertBefore)
        {
            int index = -1;
            if (insertBefore != null)
                index = IndexOf(insertBefore);

            TabletMenu cloned = new TabletMenu(sourceTabletMenu, Owner, index);

            // A constructor never returns null, so this block always runs.
            if (cloned != null)
            {
                // clone all items in this tabletMenu
                foreach (TabletMenuItem item in sourceTabletMenu.TabletMenuItems)
                {
                    cloned.TabletMenuItems.Clone(item, null);
                }
            }

            return cloned;
        }

        internal override void PostProcessCollection(MenuGroup owner)
        {
            // The base pass runs before the individual tablet menus.
            base.PostProcessCollection(owner);

            // post process TabletMenus in the collection
            foreach (TabletMenu tabletMenu in List)
            {
                tabletMenu.PostProcess(owner);
            }
        }
        #endregion
    }
}
