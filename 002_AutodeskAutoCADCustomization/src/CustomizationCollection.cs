/*
 * Keeps a list of customization elements and reports inserts, removals and replacements to an
 * owning element, held through a weak reference, by advancing its revision and raising its
 * modified event. Inserts attach each element to that owner and register its macro reference,
 * while removals and clearing undo the macro and ID registrations. A BeginUpdate and EndUpdate
 * pair turns a batch of per-item reports into a single one. All of this bookkeeping is skipped
 * while a customization section is parsing.
 */
using System;
using System.Collections;

namespace Autodesk.AutoCAD.Customization
{
    public class CustomizationCollection : CollectionBase
    {
        private bool _beginUpdate;
        private WeakReference _owner;

        /// <summary>
        /// Between this call and EndUpdate, insert, remove and set operations make no individual
        /// modification reports.
        /// </summary>
        public void BeginUpdate()
        {
            _beginUpdate = true;
        }

        /// <summary>
        /// Reports one modification only if BeginUpdate was called since the last EndUpdate.
        /// </summary>
        public void EndUpdate()
        {
            if (_beginUpdate)
            {
                OnModified();
            }
            _beginUpdate = false;
        }

        protected CustomizationCollection(CustomizationElement owner)
        {
            Owner = owner;
        }

        /// <summary>
        /// CollectionBase does not raise the per-item remove handler on Clear, so the references of
        /// every element are dropped here before the list is emptied.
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
            if (!_beginUpdate && !CustomizationSection.IsParsing)
            {
                OnModified();
            }

            RemoveReferences(o);
        }

        /// <summary>
        /// Drops the element's macro reference in its CUI when it carries one. It also removes the
        /// element's ID from the owning section's UID table when both an owner and a section exist.
        /// </summary>
        protected virtual void RemoveReferences(object o)
        {
            IReference iRef = o as IReference;
            CustomizationElement ce = o as CustomizationElement;
            if ((ce != null) && (iRef != null))
            {
                ce.GetCUI().RemoveMacroRef(iRef.MacroID, ce);
            }
            if (Owner != null)
            {
                CustomizationSection cs = Owner.CustomizationSection;
                if (cs != null && ce != null)
                {
                    cs.UIDTable.Remove(ce.ElementID);
                }
            }
        }

        /// <summary>
        /// The owner becomes the parent of every inserted element except a Workspace. A macro
        /// reference is registered only when the element has a non-null MacroID.
        /// </summary>
        protected override void OnInsertComplete(int idx, object o)
        {
            if (!_beginUpdate && !CustomizationSection.IsParsing)
            {
                OnModified();
            }

            if ((!CustomizationSection.IsParsing) && (Owner != null))
            {
                IReference iRef = o as IReference;
                CustomizationElement ce = o as CustomizationElement;
                if ((ce != null) && (iRef != null) && (iRef.MacroID != null))
                {
                    CustomizationSection cs = Owner.CustomizationSection;
                    if (cs != null)
                    {
                        cs.CUI.AddMacroRef(iRef.MacroID, ce);
                    }
                }
                if (ce != null)
                {
                    if (!(ce is Workspace))
                    {
                        ce.Parent = Owner;
                    }
                }
                if (ce != null)
                {
                    CustomizationSection cs = Owner.CustomizationSection;
                    if (cs != null)
                    {
                        CustomizationElement ce1 = cs.CUI.getMenuObj(ce.ElementID) as CustomizationElement;
                        if (ce1 != ce)
                        {
                            //there already exists an element by this id somehwere else in the CUI file.
                            //change ce's id now so they don't clash
                            ce.ElementID = ce.ElementID;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Replacing an item through the indexer only reports the change. None of the parent, macro
        /// or ID bookkeeping done for inserts and removals runs here.
        /// </summary>
        protected override void OnSetComplete(int idx, object oldObject, object newObject)
        {
            if (!_beginUpdate && !CustomizationSection.IsParsing)
            {
                OnModified();
            }
        }

        protected virtual void OnModified()
        {
            if (Owner == null)
            {
                return;
            }

            Owner.SetRevision();
            Owner.FireModifiedEvent();
        }

        protected CustomizationElement Owner
        {
            get
            {
                return _owner != null ? _owner.Target as CustomizationElement : null;
            }
            set
            {
                if (_owner == null)
                {
                    _owner = new WeakReference(value);
                }
                else
                {
                    _owner.Target = value;
                }
            }
        }

        internal virtual void PostProcessCollection(CustomizationElement owner)
        {
            Owner = owner;
        }


        public CustomizationElement this[int index]
        {
            get
            {
                return (CustomizationElement)List[index];
            }
            set
            {
                List[index] = value;
            }
        }
        /// <summary>
        /// Matches by ElementID using exact string equality, not by object identity, so a different
        /// object carrying the same ID counts as contained.
        /// </summary>
        public virtual bool Contains(CustomizationElement customElement)
        {
            if (List == null)
            {
                return false;
            }

            foreach (CustomizationElement ce in List)
            {
                if (ce.ElementID == customElement.ElementID)
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Unlike Contains, the ID comparison here ignores case. An empty ID returns -1.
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

        protected virtual void OnInsert(int index, CustomizationElement element)
        {
            if(!CustomizationSection.IsParsing && Owner != null)
            {
                ElementBase parent = Owner as ElementBase;
                if(parent is HeaderSection)
                {
                    parent = parent.Parent;
                }
            }

        }

        /// <summary>
        /// The list itself is not changed here. When existElement is found by reference, the work
        /// is delegated to that element.
        /// </summary>
        public virtual void Replace(CustomizationElement existElement, CustomizationElement newElement)
        {
            int index = List.IndexOf(existElement);
            if(index > -1)
            {
                existElement.Replace(newElement);
            }
        }

        /// <summary>
        /// An anchor that is not in the list cancels the move. Items are reinserted in the order of
        /// movedItems. Example: with [A,B,C,D], moving [D,A] before C first leaves [B,C], then
        /// inserts at C's index 1 to give [B,D,A,C].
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
            // Creating the temporary holder needs the runtime type to have a parameterless
            // constructor, public or not. The holder takes the same owner, so its insert handler
            // attaches items to that owner.
            CustomizationCollection tabRest = (CustomizationCollection)Activator.CreateInstance(this.GetType(), true);
            tabRest.Owner = Owner;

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
                    // throws when asked to remove an item it does not hold. Moves raise the normal
                    // remove and insert handlers.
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
