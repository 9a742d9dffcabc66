/*
 * Describes one change to a customization: an action, the ID of the item it applies to and, for
 * adds, the container and the item to insert after. Identity is the ElementID alone, and the
 * collections rely on that to detect duplicates.
 */
using System;

namespace Autodesk.AutoCAD.Customization
{
    internal class ModificationItem
    {
        #region Attributes

        // action the customizer will take for this item one of:take, alter, put
        private MODIFICATIONACTION action;

        // item to be modified identified by its unique ID
        private string itemID;
        // container the itemID lives in identified by its ElementID
        private string containerID;
        // insert the itemID *after* the given ElementID
        private string insertAfter;

        #endregion

        #region Constructors
        internal ModificationItem()
        {
        }

        internal ModificationItem(MODIFICATIONACTION ac, string ID)
        {
            action = ac;
            itemID = ID;
        }

        internal ModificationItem(MODIFICATIONACTION ac, string ID, string insertAfterID)
        {
            action = ac;
            itemID = ID;
            insertAfter = insertAfterID;
        }

        /// <summary>
        /// This is the only constructor that sets all four fields, matching what Write5_AddItem
        /// writes for an Add.
        /// </summary>
        internal ModificationItem(MODIFICATIONACTION ac, string ID, string contID, string insertAfterID)
        {
            action = ac;
            itemID = ID;
            containerID = contID;
            insertAfter = insertAfterID;
        }
        #endregion

        #region Properties
        internal MODIFICATIONACTION ModAction
        {
            get { return action; }
            set { action = value; }
        }

        internal string ElementID
        {
            get { return itemID; }
            set { itemID = value; }
        }

        internal string ContainerID
        {
            get { return containerID; }
            set { containerID = value; }
        }

        internal string InsertAfter
        {
            get { return insertAfter; }
            set { insertAfter = value; }
        }
        #endregion

        #region Overrides
        /// <summary>
        /// Two items are equal only when their runtime types match exactly and their ElementIDs are
        /// equal under ordinal, case-sensitive comparison. Action, container and insert position
        /// are ignored, so an Add of "X" equals a Remove of "X".
        /// </summary>
        public override bool Equals(object obj)
        {
            if ((obj == null) || (! this.GetType().Equals(obj.GetType())))
            {
                return false;
            }
            else
            {
                ModificationItem temp = ((ModificationItem)obj);
                return ( this.ElementID == temp.ElementID );
            }
        }
        /// <summary>
        /// This matches Equals, and a null ElementID makes it throw NullReferenceException.
        /// </summary>
        public override int GetHashCode()
        {
            return ElementID.GetHashCode();
        }
        /// <summary>
        /// Object.Equals treats two nulls as equal and a single null as unequal before calling
        /// Equals.
        /// </summary>
        public static bool operator ==(ModificationItem mi1, ModificationItem mi2)
        {
            return Object.Equals(mi1, mi2);
        }
        public static bool operator !=(ModificationItem mi1, ModificationItem mi2)
        {
            return !Object.Equals(mi1, mi2);
        }
        #endregion
    }//class
}//namespace
