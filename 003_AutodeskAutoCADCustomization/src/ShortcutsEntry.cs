/*
 * Supplies the row types for a shortcuts list. These are event-argument classes for editing one
 * sub-item of a Windows Forms ListView row, a comparer that sorts rows by the text in one column,
 * and ShortcutsEntry. ShortcutsEntry wraps one customization element with its name, key string and
 * a ShortcutsFilter. It derives its displayed Status, StatusImageIndex, Type and Source from that
 * filter and from a UidPair built at construction. The make methods change the status by writing
 * to the filter object it holds.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Collections;
using System.Windows.Forms;
namespace Autodesk.AutoCAD.Customization
{
    //----------------------------------------------------------------------------------------------
    public class SubItemEventArgs : EventArgs
    {
        private ListViewItem _item;
        private int _subItemIndex = -1;
        /// <summary>
        /// Pairs a ListView row with the index of one of its sub-items; the index is stored as
        /// given and not checked against the row.
        /// </summary>
        public SubItemEventArgs(ListViewItem item, int subItem)
        {
            _subItemIndex = subItem;
            _item = item;
        }
        public int SubItem
        {
            get
            {
                return _subItemIndex;
            }
        }
        public ListViewItem Item
        {
            get
            {
                return _item;
            }
        }
    }
    //----------------------------------------------------------------------------------------------
    public class SubItemEndEditingEventArgs : SubItemEventArgs
    {
        private string _text = string.Empty;
        private bool _cancel = true;
        /// <summary>
        /// Carries the text to show after editing and a Cancel flag, both writable by handlers that
        /// receive the event.
        /// </summary>
        public SubItemEndEditingEventArgs(ListViewItem item, int subItem, String display, bool cancel)
            : base(item, subItem)
        {
            _text = display;
            _cancel = cancel;
        }
        public string DisplayText
        {
            get
            {
                return _text;
            }
            set
            {
                _text = value;
            }
        }
        public bool Cancel
        {
            get
            {
                return _cancel;
            }
            set
            {
                _cancel = value;
            }
        }

    }

    
    //----------------------------------------------------------------------------------------------
    class ListViewItemComparer : System.Collections.IComparer
    {
        private int m_column;
        private bool m_ascending;
        public ListViewItemComparer(int column, bool ascending)
        {
            m_column = column;
            m_ascending = ascending;
        }
        /// <summary>
        /// Both arguments must be ListViewItems with a sub-item at the stored column, or the cast
        /// or the indexer throws. Descending order comes from swapping the operands of the
        /// culture-sensitive String.Compare: for texts "A" and "B", ascending returns a negative
        /// value and descending a positive one.
        /// </summary>
        public int Compare(object x, object y)
        {
            String from = ((ListViewItem)x).SubItems[m_column].Text;
            String to = ((ListViewItem)y).SubItems[m_column].Text;
            if (m_ascending == false)
            {
                return System.String.Compare(to, from);
            }
            else
            {
                return System.String.Compare(from, to);
            }
        }
    }
//----------------------------------------------------------------------------------------------

   public class ShortcutsEntry
    {
        private UidPair m_uidPair;
        private CustomizationElement m_obj;
        private CustomizationElement m_obj2;
        private string m_name;
        private string m_keys;
        private ShortcutsFilter m_filter;
        public ShortcutsEntry(
            CustomizationSection resolver,
            CustomizationElement obj,
            string uid,
            string name,
            string keys,
            ShortcutsFilter filter)
        {
            // A UidPair is created only when obj is not null; Cui, Uid and Source read through
            // m_uidPair, so they require a non-null element here.
            CustomizationElement el = obj as CustomizationElement;
            if (el != null)
            {
                m_uidPair = new UidPair(resolver, el.ElementID);
            }
            m_obj = obj;
            m_obj2 = null;
            m_name = name;
            m_keys = keys;
            // The filter is kept by reference, so the make methods below also change the status
            // seen by any other holder of the same filter object.
            m_filter = filter;
        }

        public CustomizationSection Cui
        {
            get {
                return m_uidPair.Cui;
            }
        }
        public string Uid 
        {
            get
            {
                return m_uidPair.Uid;
            }
        }
        public UidPair UidPair {
            get {
                return m_uidPair;
            }
        }
        public CustomizationElement KeyObj{
            get {
                return m_obj;
            }
        }
        public CustomizationElement KeyObj2 {
            get {
                return m_obj2;
            }  
            set {
                m_obj2 = value;
            }
        }
        public string Status {
            get {
                return TypeDescriptor.GetConverter(typeof(ShortcutsGroup.Status)).ConvertToString(m_filter.Status);
            }
        }

        public int StatusImageIndex {
            get {
                // Offsets the status by one, so a status whose underlying value is 1 maps to image
                // index 0.
                int ret = (int)(m_filter.Status - 1);
                return ret;
            }
        }
        
        public string ShortcutName {
            get {
                return m_name;
            }
            set {
                m_name = value;
            }
        }
        public string Keys {
            get {
                return m_keys;
            }
            set {
                m_keys = value;
            }
        }
        public string Type {
            get {
                return TypeDescriptor.GetConverter(typeof(ShortcutsGroup.Type)).ConvertToString(m_filter.Type);
            }
        }
        public string Source {
            get {
                return m_uidPair.Cui.MenuGroupName;
            }
        }
        public ShortcutsFilter Filter {
            get {
                return m_filter;
            }
        }
        /// <summary>
        /// Joins the five displayed columns with tab characters in the order Status, name, keys,
        /// Type, Source.
        /// </summary>
        public override string ToString() {
            return Status+"\t"+ShortcutName+"\t"+Keys+"\t"+Type+"\t"+Source;
        }
        public void makeActive()
        {
            m_filter.Status = ShortcutsGroup.Status.Active;                          
        }
        public void makeInactive()
        {
            m_filter.Status = ShortcutsGroup.Status.Inactive;
        }
        public void makeUnassigned()
        {
            m_filter.Status = ShortcutsGroup.Status.Unassigned;
        }

        /// <summary>
        /// True only when the filter's status equals Active; the All status does not count as
        /// active.
        /// </summary>
        public bool Active {
            get {
                return (ShortcutsGroup.Status.Active == m_filter.Status);
            }
        
        }
    }
}
