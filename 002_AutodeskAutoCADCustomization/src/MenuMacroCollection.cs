using System;
using System.Collections;

namespace Autodesk.AutoCAD.Customization
{
    /// <summary>
    /// Macros of one macro group. Outside parsing, adding an object that is already present is
    /// ignored.
    /// </summary>
    public class MenuMacroCollection : CollectionBase
    {
        /// <summary>
        /// Adds an item to the collection.
        /// </summary>
        /// <param name="menuMacro">The MenuMacro to add.</param>
        public void Add(MenuMacro menuMacro)
        {
            // The Contains check is by reference, so a separate macro with the same ID is still
            // added.
            if (!CustomizationSection.IsParsing && Contains(menuMacro))
            {
                return;
            }
            List.Add(menuMacro);
        }


        /// <summary>
        /// Removes an item from the collection.
        /// </summary>
        /// <param name="index">The index of the element to be removed.</param>
        public void Remove(int index)
        {
            List.RemoveAt(index);
        }

        /// <summary>
        /// Removes an item from the collection.
        /// </summary>
        /// <param name="element">The element to be removed.</param>
        public void Remove(MenuMacro element)
        {
            if (List.Contains(element))
                List.Remove(element);
        }


        /// <summary>
        /// The indexer property that returns the item at the specified index.
        /// </summary>
        /// <param name="index">The index of the item to return.</param>
        public MenuMacro this[int index]
        {
            get
            {
                return (MenuMacro)List[index];
            }
            set
            {
                List[index] = value;
            }
        }

        /// <summary>
        /// Inserts the specified value at the specified index into the collection.
        /// </summary>
        /// <param name="value">The MenuMacro to insert.</param>
        public void Insert(int index, MenuMacro value)
        {
            List.Insert(index, value);
        }

        /// <summary>
        /// Returns the index of the specified value in the collection.
        /// </summary>
        /// <param name="item">The MenuMacro for whose index to search.</param>
        public int IndexOf(MenuMacro item)
        {
            return List.IndexOf(item);
        }

        /// <summary>
        /// The ID match ignores case. Items are cast without a null check, so a null entry would
        /// throw.
        /// </summary>
        public int IndexOf(string macroID)
        {
            for (int i = 0; i < List.Count; i++)
            {
                MenuMacro mm = List[i] as MenuMacro;
                if (Util.IsEqualNoCase(mm.ElementID, macroID))
                    return i;
            }
            return -1;
        }

        /// <summary>
        /// Returns true or false depending on the existence of the specified value.
        /// </summary>
        /// <param name="value">The MenuMacro to search for.</param>
        public bool Contains(MenuMacro value)
        {
            return List.Contains(value);
        }

        /// <summary>
        /// Copies the elements of a MenuMacroCollection instance to an array. 
        /// </summary>
        /// <param name="array">The target MenuMacro array to copy to.</param>
        /// <param name="index">The zero-based relative index in array where copying begins.</param>
        public void CopyTo(MenuMacro[] array, int index)
        {
            List.CopyTo(array, index);
        }

        protected override void OnClear()
        {
            foreach (object cusElem in List)
            {
                RemoveReferences(cusElem);
            }
            base.OnClear();
        }

        /// <summary>
        /// References are removed only outside parsing, and nothing here flags the collection as
        /// modified.
        /// </summary>
        protected override void OnRemoveComplete(int idx, object o)
        {
            if (!CustomizationSection.IsParsing)
            {
               RemoveReferences(o);
            }
        }

        /// <summary>
        /// The section is reached through the first item left in the list, or through the removed
        /// macro itself when no item is left.
        /// </summary>
        protected void RemoveReferences(object o)
        {
            CustomizationElement ce = o as CustomizationElement;
            MenuMacro owner = List.Count > 0 ? this[0] : o as MenuMacro;
            if (owner != null)
            {
                owner.CustomizationSection.UIDTable.Remove(ce.ElementID);
            }
        }

        protected override void OnInsertComplete(int idx, object o)
        {
            if (!CustomizationSection.IsParsing)
            {
                CustomizationElement ce = o as CustomizationElement;
                if (ce != null)
                {
                    CustomizationElement ce1 = null;
                    if (List.Count > 0)
                    {
                        ce1 = this[0].GetCUI().getMenuObj(ce.ElementID) as CustomizationElement;
                     }
                }
            }
        }

        /// <summary>
        /// Gives every distinct tag across all macros, sorted. A tag that differs only in case is
        /// listed again.
        /// </summary>
        public ArrayList AllTags
        {
            get
            {
                ArrayList arrtags = new ArrayList();
                foreach (MenuMacro mm in List)
                {
                    foreach (string s in mm.macro.Tags)
                    {
                        if (!arrtags.Contains(s))
                        {
                            arrtags.Add(s);
                        }
                    }
                }
                arrtags.Sort();
                return arrtags;
            }
        }

    }

}
