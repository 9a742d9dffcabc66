/*
 * Holds the owning MenuGroup's file list with the base class's name matching and change reports,
 * and adds ordered bulk insertion.
 */
using System.Collections;

namespace Autodesk.AutoCAD.Customization
{
    public class LspFileCollection : CuiFileCollectionBase
    {
        internal LspFileCollection() { }
        internal LspFileCollection(MenuGroup owner)
        {
            Owner = owner;
        }

        internal virtual void PostProcessCollection(MenuGroup owner)
        {
            Owner = owner;
        }

        /// <summary>
        /// Non-string entries are skipped. The position advances even when Insert only updates a
        /// name that is already listed.
        /// </summary>
        public void InsertRange(int startIndex, ArrayList newItems)
        {
            int ct = startIndex;
            for (int ix = 0; ix < newItems.Count; ix++)
            {
                string sr = newItems[ix] as string;
                if (sr != null)
                {
                    Insert(ct, sr);
                    ct++;
                }
            }
            OnModified();
        }

    }
}
