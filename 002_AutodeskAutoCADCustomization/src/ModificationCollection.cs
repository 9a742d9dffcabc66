using System;
using System.Collections;

namespace Autodesk.AutoCAD.Customization
{
    internal class ModificationCollection:	CollectionBase
    {
        #region member vars
        // user to fire modified events
        private CustomizationModification _owner;
        #endregion

        #region constructors
        internal ModificationCollection( CustomizationModification owner)
        {
            _owner = owner;
        }
        #endregion

        #region collection basics
        /// <summary>
        /// Duplicates by ElementID are silently ignored, so AddItem's own Contains check is
        /// repeated here.
        /// </summary>
        internal void Add( ModificationItem mi ) 
        {
            if (! Contains(mi)) 
                List.Add(mi);
        }

        internal void Remove( int index ) 
        {
            List.RemoveAt(index);
        }

        internal void Remove( ModificationItem mi ) 
        {
            if (List.Contains(mi))
                List.Remove(mi);
        }

        internal ModificationItem this[int index]  
        {
            get  { return ( (ModificationItem) List[index]); }
            set  { List[index] = value; }
        }

        internal void Insert(int index, ModificationItem value) 
        {
            List.Insert(index, value);
        }

        #endregion

        #region FindByID collection APIs 
        internal int IndexOf(ModificationItem item) 
        {
            return(List.IndexOf(item));
        }

        internal int IndexOf(string ElementID) 
        {
            for (int i = 0; i < List.Count;i++)
            {
                ModificationItem tempMI = List[i] as ModificationItem;
                // The match ignores case, as does Contains(string) below.
                if (Util.IsEqualNoCase(tempMI.ElementID, ElementID)) 
                    return i;
            }
            return -1;
        }

        internal ModificationItem FindByID(string ElementID) 
        {
            int index =  IndexOf(ElementID);
            if (index == -1)
                return null;
            else
                return((ModificationItem)List[index]);	
        }

        internal bool Contains(ModificationItem value) 
        {
            return(List.Contains(value));
        }

        internal bool Contains(string elementID)
        {
            if (List == null)
                return false;

            foreach (ModificationItem mi in List)
            {
                if (Util.IsEqualNoCase(mi.ElementID, elementID))
                {
                    return true;
                }
            }
            return false;
        }
        #endregion

        protected override void OnRemoveComplete(int idx, object o)
        {
            // if we are not loading the file from scratch and we have been added
            // to by the source document, if not then we know for sure that this item
            // has been added to the source document so we can fire the modified event
            // if a user or API does it
            if (! CustomizationSection.IsParsing)
                OnModified();
        }

        protected override void OnInsertComplete(int idx, object o)
        {
            // if we are not loading the file from scratch and we have been added
            // to by the source document, if not then we know for sure that this item
            // has been added to the source document so we can fire the modified event
            // if a user or API does it
            if (!_owner.IsParsing)
                OnModified();
        }

        protected override void OnSetComplete(int idx, object o, object o2)
        {
            // if we are not loading the file from scratch and we have been added
            // to by the source document, if not then we know for sure that this item
            // has been added to the source document so we can fire the modified event
            // if a user or API does it
            if (!_owner.IsParsing)
                OnModified();
        }

        protected void OnModified()
        {
            // Every insert, set or remove outside parsing marks the owner dirty and raises its
            // Modified event.
            _owner.MakeDirty();
        }

    }	// collection class
}	// namespace
