using System;
using System.Windows.Forms;

namespace Autodesk.Gis.Map.AsciiImport.Utils
{
    /// <summary>
    /// EventArgs for the Item TextChanged that occurs when we already know its combobox.
    /// </summary>
    internal class ItemTextChangedEventArgs : EventArgs
    {
        private ListViewItem lvItem;

        /// <summary>
        /// Carries the list row whose text changed so handlers need not look it up again.
        /// </summary>
        public ItemTextChangedEventArgs(ListViewItem lvItem)
        {
            this.lvItem = lvItem;
        }

        /// <summary>
        /// Returns the row given at construction; it may be null if the raiser passed null.
        /// </summary>
        public ListViewItem SelectedItem
        {
            get { return lvItem; }
        }
    }
}
