/*
 * Keeps Macro objects sorted by descending Revision, with at most one per revision value, as long
 * as changes go only through Add and Remove.
 */
using System;
using System.Collections;

namespace Autodesk.AutoCAD.Customization
{
    public class MacroCollection : ICollection
    {
        /// <summary>
        /// Backing list; the ICollection members pass straight through to it.
        /// </summary>
        private ArrayList List = new ArrayList();

        /// <summary>
        /// Walks from the front and stops either at an equal revision, which is replaced in place,
        /// or just before the first lower one. The insertion index is returned. Example: revisions
        /// [5,3,1] plus a revision-4 macro stop at index 1, giving [5,4,3,1].
        /// </summary>
        public int Add(Macro macro)
        {
            int idx = 0;
            for (; idx < List.Count; idx++)
            {
                Macro m = (Macro)List[idx];
                if (m.Revision == macro.Revision)
                {
                    List.RemoveAt(idx);
                    break;
                }
                else if (m.Revision < macro.Revision)
                {
                    break;
                }
            }
            List.Insert(idx, macro);
            return idx;
        }

        public void Remove(int index)
        {
            List.RemoveAt(index);
        }

        public Macro this[int index]
        {
            get
            {
                return (Macro)List[index];
            }
        }

        public int IndexOf(Macro value)
        {
            return List.IndexOf(value);
        }

        public bool Contains(Macro value)
        {
            return List.Contains(value);
        }

        public void CopyTo(Array array, int index)
        {
            List.CopyTo(array, index);
        }

        public int Count
        {
            get
            {
                return List.Count;
            }
        }

        public bool IsSynchronized
        {
            get
            {
                return List.IsSynchronized;
            }
        }

        public object SyncRoot
        {
            get
            {
                return List.SyncRoot;
            }
        }

        public IEnumerator GetEnumerator()
        {
            return List.GetEnumerator();
        }
    }
}
