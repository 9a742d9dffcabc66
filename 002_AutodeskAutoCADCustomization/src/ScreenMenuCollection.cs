using System;

namespace Autodesk.AutoCAD.Customization
{
    /// <summary>
    /// collection of ScreenMenu
    /// </summary>
    public class ScreenMenuCollection : MenuGroupItemsCollection
    {
        // constructors
        internal ScreenMenuCollection() : base(null) {}
        /// <summary>
        /// The parameterless constructor leaves the owner null.
        /// </summary>
        internal ScreenMenuCollection(MenuGroup owner) : base(owner) {}

        #region Public methods and properties

        /// <summary>
        /// Add an screenMenu
        /// </summary>
        /// <param name="screenMenu">the screenMenu element to add</param>
        public void Add(ScreenMenu screenMenu)
        {
            List.Add( screenMenu );
        }

        /// <summary>
        /// Remove the screenMenu at the specified position
        /// </summary>
        /// <param name="index">zero-based index of menu to be removed</param>
        public void Remove(int index)
        {
            List.RemoveAt(index);
        }

        /// <summary>
        /// Remove the specified ScreenMenu from the collection
        /// </summary>
        /// <param name="element">the menu to remove </param>
        public void Remove(ScreenMenu element)
        {
            if (List.Contains(element))
            {
                List.Remove(element);
            }
        }


        public new ScreenMenu this[int index]
        {
            get { return (ScreenMenu)List[index]; }
            set { List[index] = value; }
        }


        public void Insert(int index, ScreenMenu value)
        {
            List.Insert(index, value);
        }

        public int IndexOf(ScreenMenu value)
        {
            return List.IndexOf(value);
        }

        public bool Contains(ScreenMenu value)
        {
            return List.Contains(value);
        }

        public void CopyTo(ScreenMenu[] array, int index)
        {
            List.CopyTo(array, index);
        }


        /// <summary>
        /// Only the source type is checked; an insertBefore of another type becomes null.
        /// </summary>
        public override CustomizationElement Clone(CustomizationElement source, CustomizationElement insertBefore, ref ContainerCloneAction action)
        {
            ScreenMenu sourceScreenMenu = source as ScreenMenu;
            ScreenMenu insertMenu = insertBefore as ScreenMenu;

            if (sourceScreenMenu == null)
                throw new InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));

            // the action may be changed after this call.
            return Clone(sourceScreenMenu, insertMenu, ref action);
        }

        public ScreenMenu Clone(ScreenMenu sourceScreenMenu, ScreenMenu insertBefore, 
                               ref ContainerCloneAction cAction)
        {
            int index = -1;
            // come up with a default name, initialized to Name
            //
            string newName;
            bool ok = true;

            // An insertBefore not in the collection gives -1, as if none was given.
            if (insertBefore != null)
                index = IndexOf(insertBefore);

            // test for name collision
            newName = sourceScreenMenu.Name;
            // Names are compared with ==, so a case-only difference counts as no collision.
            foreach (ScreenMenu item in this)
            {
                if (newName == item.Name)
                {
                    ok = false;
                    break;
                }
            }
            string baseName = newName;

            ScreenMenu cloned = null;

            // clone
            if (ok)
            {
                // no collision, clone with the name known to be good
                //
                cloned = new ScreenMenu( sourceScreenMenu, Owner, index);
                cloned.Name = newName;
            }
            else
            {
                // An unhandled action value leaves cloned null and returns null.
                switch (cAction)
                {
                    // With a prefix of "Copy of " and name "Main", tries "Copy of Main1", "Copy of
                    // Main2" and so on until unused.
                    case ContainerCloneAction.Rename:
                        {
                            // collision takes place
                            // have to make a new name
                            newName = LocalAPIResources.GetString("CSTW_CopyOf") + newName;

                            int i = 1;
                            while (! ok)
                            {
                                baseName = newName + i.ToString();
                                // assume that it's unique
                                ok = true;
                                foreach (ScreenMenu item in this)
                                {
                                    if (baseName == item.Name)
                                    {
                                        ok = false;
                                        break;
                                    }
                                }
                                i++;
                            }
                            cloned = new ScreenMenu( sourceScreenMenu, Owner, index);
                            cloned.Name = baseName;
                        }
                        break;
                    case ContainerCloneAction.Replace:
                        foreach (ScreenMenu sMenu in this)
                        {
                            // baseName still holds the source name here, so this finds the
                            // colliding menu.
                            if (baseName == sMenu.Name)
                            {
                                cloned = sMenu;
                                break;
                            }
                        }
                        if (cloned == null)
                            throw new ArgumentNullException();
                        
                        // replace members of that menu with the source
                        cloned.Replace(sourceScreenMenu);
                        break;
                    case ContainerCloneAction.Check:
                        throw new DuplicateContainerException();
                }
            }

            // In the Replace case the items are cloned into the existing menu after Replace.
            if (cloned != null)
            {
                // clone all items in this screenmenu
                foreach (ScreenMenuItem item in sourceScreenMenu.ScreenMenuItems)
                {
                    // Null insertBefore appends each item, keeping the source order.
                    cloned.ScreenMenuItems.Clone(item, null);
                }
            }

            return cloned;
        }

        internal override void PostProcessCollection(MenuGroup owner)
        {
            // The base pass runs before the individual menus are processed.
            base.PostProcessCollection(owner);
            // post process ScreenMenus in the collection
            foreach (ScreenMenu screenMenu in List)
            {
                screenMenu.PostProcess(owner);
            }
        }
        #endregion
    }
}
