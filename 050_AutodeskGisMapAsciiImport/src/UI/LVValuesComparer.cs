/*
 * Orders ListViewItems by their Tag, which must hold a boxed Int32. Comparison is numeric, so tags
 * 2 and 10 sort with 2 first.
 */
using System;
using System.Collections;
using System.Windows.Forms;

namespace Autodesk.Gis.Map.AsciiImport.UI
{
    internal class LvValuesComparer : IComparer
    {
        #region IComparer Members

        public int Compare(Object x, Object y)
        {
            ListViewItem lvix = x as ListViewItem;
            ListViewItem lviy = y as ListViewItem;

            return Comparer.DefaultInvariant.Compare((Int32)lvix.Tag, (Int32)lviy.Tag);
        }

        #endregion
    }

}
