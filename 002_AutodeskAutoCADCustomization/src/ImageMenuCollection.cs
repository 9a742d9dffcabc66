/*
 * Holds the ImageMenu elements of a menu group as a typed list; add, remove, index and copy calls
 * pass straight to the underlying List. Cloning is the involved path. The untyped Clone override
 * checks the source type and hands off to the typed Clone. That method settles a DialogTitle clash
 * according to the ContainerCloneAction given, then copies every ImageMenuItem of the source into
 * the result. PostProcessCollection lets the base class run first, then asks each ImageMenu to
 * post-process itself against the owning menu group.
 */
using System;

namespace Autodesk.AutoCAD.Customization
{
    /// <summary>
    /// collection of ImageMenu
    /// </summary>
    public class ImageMenuCollection : MenuGroupItemsCollection
    {
        // constructors
        internal ImageMenuCollection() : base(null) {}
        internal ImageMenuCollection(MenuGroup owner) : base(owner) {}

        #region Public methods and properties

        /// <summary>
        /// Add an imageMenu
        /// </summary>
        /// <param name="imageMenu">the imageMenu element to add</param>
        public void Add(ImageMenu imageMenu)
        {
            List.Add( imageMenu );
        }

        /// <summary>
        /// Remove the imageMenu at the specified position
        /// </summary>
        /// <param name="index"></param>
        public void Remove(int index)
        {
            List.RemoveAt(index);
        }

        /// <summary>
        /// Remove the specified ImageMenu from the collection
        /// </summary>
        /// <param name="element">the ImageMenu to remove </param>
        public void Remove(ImageMenu element)
        {
            if (List.Contains(element))
            {
                List.Remove(element);
            }
        }


        public new ImageMenu this[int index]
        {
            get { return (ImageMenu)List[index]; }
            set { List[index] = value; }
        }


        public void Insert(int index, ImageMenu value)
        {
            List.Insert(index, value);
        }

        public int IndexOf(ImageMenu value)
        {
            return List.IndexOf(value);
        }

        public bool Contains(ImageMenu value)
        {
            return List.Contains(value);
        }

        public void CopyTo(ImageMenu[] array, int index)
        {
            List.CopyTo(array, index);
        }


        public override CustomizationElement Clone(CustomizationElement source, CustomizationElement insertBefore, ref ContainerCloneAction action)
        {
            ImageMenu sourceImageMenu = source as ImageMenu;
            ImageMenu insertMenu = insertBefore as ImageMenu;

            if (sourceImageMenu == null)
                throw new InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));

            // the action may be changed after this call.
            return Clone(sourceImageMenu, insertMenu, ref action);
        }

        /// <summary>
        /// The insert position is IndexOf(insertBefore), so it is -1 both when no insertBefore is
        /// given and when it is not in this list. That value goes unchanged to the ImageMenu
        /// constructor.
        /// </summary>
        public ImageMenu Clone(ImageMenu sourceImageMenu, ImageMenu insertBefore, 
                               ref ContainerCloneAction cAction)
        {
            int index = -1;

            // come up with a default name, initialized to DialogTitle
            //
            string newDialog;
            bool ok = true;

            if (insertBefore != null)
                index = IndexOf(insertBefore);

            // test for name collision
            newDialog = sourceImageMenu.DialogTitle;
            // A clash is an exact string match on DialogTitle using ==, so it is case-sensitive:
            // "Hatch" and "HATCH" do not collide here. The first match stops the scan.
            foreach (ImageMenu item in this)
            {
                if (newDialog == item.DialogTitle)
                {
                    ok = false;
                    break;
                }
            }
            // baseName keeps the original title; the Replace branch below searches for it, and the
            // Rename branch overwrites it.
            string baseName = newDialog;

            ImageMenu cloned = null;

            // clone
            if (ok)
            {
                // no collision, clone with the name known to be good
                //
                cloned = new ImageMenu( sourceImageMenu, Owner, index);
                cloned.DialogTitle = newDialog;
            }
            else
            {
                // Reached only on a clash. Rename makes a new title, Replace reuses the existing
                // menu, and Check throws. Any other action value leaves cloned null, so the item
                // copy below is skipped and null is returned.
                switch (cAction)
                {
                    case ContainerCloneAction.Rename:
                        {
                            // collision takes place
                            // have to make a new name
                            newDialog = LocalAPIResources.GetString("CSTW_CopyOf") + newDialog;

                            // Numbering always starts at 1, and the bare prefixed title is never
                            // tried on its own. For a source titled "Hatch", the candidates are
                            // the localized prefix + "Hatch1", then prefix + "Hatch2", and so on,
                            // until no menu in the collection has that title.
                            int i = 1;
                            while (! ok)
                            {
                                baseName = newDialog + i.ToString();
                                // assume that it's unique
                                ok = true;
                                foreach (ImageMenu item in this)
                                {
                                    if (baseName == item.DialogTitle)
                                    {
                                        ok = false;
                                        break;
                                    }
                                }
                                i++;
                            }
                            cloned = new ImageMenu( sourceImageMenu, Owner, index);
                            cloned.DialogTitle = baseName;
                        }
                        break;
                    case ContainerCloneAction.Replace:
                        // This looks up the existing menu whose title equals the source's original
                        // title. If no menu matches, it throws ArgumentNullException. When one
                        // matches, that menu is returned in place of a new one, after taking over
                        // the source's members.
                        foreach (ImageMenu iMenu in this)
                        {
                            if (baseName == iMenu.DialogTitle)
                            {
                                cloned = iMenu;
                                break;
                            }
                        }
                        if (cloned == null)
                            throw new ArgumentNullException();
                        
                        // replace members of that menu with the source
                        cloned.Replace(sourceImageMenu);
                        break;
                    case ContainerCloneAction.Check:
                        // Check never clones; a title clash is reported to the caller as
                        // DuplicateContainerException.
                        throw new DuplicateContainerException();
                }
            }

            // Runs for whichever branch produced the result, so in the Replace case the source's
            // items are cloned into the existing menu too. Passing null as insertBefore makes each
            // item go through the no-position path of ImageMenuItemCollection.Clone.
            if (cloned != null)
            {
                // clone all items in this image menu
                foreach (ImageMenuItem item in sourceImageMenu.ImageMenuItems)
                {
                    cloned.ImageMenuItems.Clone(item, null);
                }
            }

            return cloned;
        }

        /// <summary>
        /// [override]
        /// </summary>
        internal override void PostProcessCollection(MenuGroup owner)
        {
            // The base pass runs before any menu is post-processed.
            base.PostProcessCollection(owner);
            // post process ImageMenus in the collection
            foreach (ImageMenu iMenu in List)
            {
                iMenu.PostProcess(owner);
            }
        }
        #endregion
    }
}
