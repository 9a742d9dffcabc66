/*
 * Keeps a list of elements that belong to a MenuGroup, which is held through a weak reference, and
 * marks a change on every insert, remove and set made outside parsing. Inserts make the owner each
 * element's parent, while removals and clearing drop element IDs from the owner's section UID
 * table. It also provides element-ID lookup, group moves and a Clone hook for derived collections.
 */
using System;
using System.Collections;

namespace Autodesk.AutoCAD.Customization
{
    public class MenuGroupItemsCollection : CollectionBase
    {
        private WeakReference _owner;
        internal MenuGroupItemsCollection(MenuGroup owner)
        {
            Owner = owner;
        }

        /// <summary>
        /// Clear does not raise the per-item remove handler, so the IDs of every element are
        /// dropped here first.
        /// </summary>
        protected override void OnClear()
        {
            foreach (object cusElem in List)
            {
                RemoveReferences(cusElem);
            }
            base.OnClear();
        }

        protected override void OnRemoveComplete(int idx, object o)
        {
            if (!CustomizationSection.IsParsing)
            {
                OnModified();
            }

            RemoveReferences(o);
        }
        protected virtual void RemoveReferences(object o)
        {
            CustomizationElement ce = o as CustomizationElement;
            if (Owner != null && ce != null)
            {
                Owner.CustomizationSection.UIDTable.Remove(ce.ElementID);
            }
        }

        /// <summary>
        /// Inserted objects must derive from ElementBase, because Parent is set through that cast.
        /// The parent and ID handling runs only outside parsing and only while the owner is alive.
        /// </summary>
        protected override void OnInsertComplete(int idx, object o)
        {
            if (!CustomizationSection.IsParsing && Owner != null)
            {
                OnModified();
                ElementBase ce = o as ElementBase;
                CustomizationElement ce1 = o as CustomizationElement;
                ce.Parent = Owner;

                if (ce1 != null)
                {
                    CustomizationElement ce2 = Owner.GetCUI().getMenuObj(ce1.ElementID) as CustomizationElement;
                    if (ce2 != ce1)
                    {
                        //there already exists an element by this id somehwere else in the CUI file.
                        //change ce's id now so they don't clash
                        ce1.ElementID = ce1.ElementID;
                    }
                }
            }
        }

        protected override void OnSetComplete(int idx, object o, object o2)
        {
            if (!CustomizationSection.IsParsing)
            {
                OnModified();
            }
        }

        /// <summary>
        /// The change is recorded on the first element in the list rather than on the owner. A
        /// change that leaves the list empty, such as removing its last item, therefore marks
        /// nothing.
        /// </summary>
        protected virtual void OnModified()
        {
            if (Owner == null)
                return;

            if (List != null && List.Count > 0 && List[0] != null && List[0] is ElementBase)
            {
                (List[0] as ElementBase).SetIsModified();
            }
        }

        /// <summary>
        /// Held weakly, so this returns null once the MenuGroup has been collected.
        /// </summary>
        public MenuGroup Owner
        {
            get
            {
                return _owner != null ? _owner.Target as MenuGroup : null;
            }
            set
            {
                if(_owner == null)
                {
                    _owner = new WeakReference(value);
                }
                else
                {
                    _owner.Target = value;
                }
            }
        }

        internal virtual void PostProcessCollection(MenuGroup owner)
        {
            Owner = owner;
        }

        /// <summary>
        /// This version clones nothing and returns null; ButtonGroupCollection overrides it.
        /// </summary>
        public virtual CustomizationElement Clone(CustomizationElement source, CustomizationElement insertBefore, ref ContainerCloneAction action)
        {
            return null;
        }

        /// <summary>
        /// IDs are compared ignoring case. An empty ID returns -1.
        /// </summary>
        public virtual int IndexOf(string elementId)
        {
            if (List == null || Util.IsEmpty(elementId))
            {
                return -1;
            }

            for (int i = 0; i < List.Count; i++)
            {
                CustomizationElement ce = List[i] as CustomizationElement;
                if (Util.IsEqualNoCase(ce.ElementID, elementId))
                {
                    return i;
                }
            }
            return -1;
        }

        public CustomizationElement this[int index]
        {
            get
            {
                return (CustomizationElement)List[index];
            }
        }
        /// <summary>
        /// An anchor that is not in the list cancels the move. Otherwise the removed items are
        /// reinserted in movedItems order before the anchor, or at the end when it is null.
        /// Example: [A,B,C,D] with [D,A] moved before C gives [B,D,A,C].
        /// </summary>
        internal void MoveItems(object tabItemInsertBefore, ArrayList movedItems)
        {
            if (tabItemInsertBefore != null && List.IndexOf(tabItemInsertBefore) < 0)
            {
                return;
            }
            // When the anchor is itself moved, the moved items go before the next item that stays.
            if (tabItemInsertBefore != null && movedItems.Contains(tabItemInsertBefore))
            {
                int i = List.IndexOf(tabItemInsertBefore);
                while (i < List.Count && movedItems.Contains(List[i]))
                {
                    i++;
                }
                tabItemInsertBefore = (i < List.Count) ? List[i] : null;
            }
            // The holder is a plain MenuGroupItemsCollection with the same owner, so adding to it
            // runs its insert handler against that owner.
            MenuGroupItemsCollection tabRest = new MenuGroupItemsCollection(Owner);
            foreach (object o in movedItems)
            {
                if (o == null)
                {
                    continue;
                }
                CustomizationElement tab = o as CustomizationElement;
                if (tab != null)
                {
                    tabRest.List.Add(tab);
                    // Each non-null moved element must be in this list, because CollectionBase
                    // throws when asked to remove an item it does not hold.
                    List.Remove(tab);
                }
            }
            int index = (tabItemInsertBefore == null) ? Count : List.IndexOf(tabItemInsertBefore);
            foreach (CustomizationElement tab in tabRest)
            {
                List.Insert(index++, tab);
            }
        }
    }
}
