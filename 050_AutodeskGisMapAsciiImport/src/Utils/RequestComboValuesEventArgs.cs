/*
 * Event data that names a list view item and lets a handler supply combo values for that item
 * through a settable array.
 */
using System;
using System.Windows.Forms;

namespace Autodesk.Gis.Map.AsciiImport.Utils
{
    /// <summary>
    /// EventArgs for the Item ComboValues Request event.
    /// </summary>
    internal class RequestComboValuesEventArgs : EventArgs
    {
        private ListViewItem lvItem;
        private string[] comboValues;

        public RequestComboValuesEventArgs(ListViewItem lvItem)
        {
            this.lvItem = lvItem;
        }

        public ListViewItem SelectedItem
        {
            get { return lvItem; }
        }

        /// <summary>
        /// Stays null until a handler assigns it; the array reference is stored as given.
        /// </summary>
        public string[] ComboValues
        {
            get { return comboValues; }
            set { comboValues = value; }
        }
    }
}
