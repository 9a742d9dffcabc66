/*
 * Keeps an ordered list of file paths in which two entries count as the same when their file-name
 * parts match, ignoring case, so each file name appears once whatever its directory. Adding or
 * inserting a name that is already listed updates the stored path in place instead of growing the
 * list. Every change is reported to an owner that is held only through a weak reference. Reports
 * are suppressed while a customization section is parsing, and once that owner is gone.
 */
using System;
using System.Collections.Specialized;

namespace Autodesk.AutoCAD.Customization
{
    public class CuiFileCollectionBase : StringCollection
    {
        private WeakReference _owner;

        /// <summary>
        /// The setter accepts only CustomizationElement or MenuGroup values, so assigning null also
        /// throws. The reference is weak, so the getter returns null after the owner has been
        /// collected.
        /// </summary>
        internal ElementBase Owner
        {
            get
            {
                return _owner != null ? _owner.Target as ElementBase : null;
            }
            set
            {
                if(!(value is CustomizationElement) && !(value is MenuGroup))
                {
                    throw new InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));
                }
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

        protected void OnValidate(object value)
        {
            if (!(value is string))
            {
                throw new InvalidCastException(LocalAPIResources.GetString("API_Invalid_Type"));
            }
        }

        protected virtual void OnModified()
        {
            if (!CustomizationSection.IsParsing && Owner != null)
            {
                Owner.SetIsModified();
            }
        }

        /// <summary>
        /// Returns the position of the entry that now holds the name, or -1 for null or empty
        /// input. Example: with "C:\a\x.lsp" stored, adding "D:\b\X.LSP" matches it by file name;
        /// because the full strings differ, the stored path becomes the new one and 0 is returned.
        /// </summary>
        public int Add(string fileName)
        {
            if (string.IsNullOrEmpty(fileName))
                return -1;

            int ix = IndexOf(fileName);
            if (ix >= 0)
            {
                if (!Util.IsEqualNoCase(this[ix], fileName))
                {
                    this[ix] = fileName;         // this might just be changes in case
                    OnModified();
                }
                return ix;
            }
            int result = base.Add(fileName);
            OnModified();
            return result;
        }

        public void Add(string fileName, object insertBefore)
        {
            if (string.IsNullOrEmpty(fileName))
                return;

            int ix = IndexOf(fileName);
            if (ix >= 0)
            {
                if (!Util.IsEqualNoCase(this[ix], fileName))
                {
                    this[ix] = fileName;         // this might just be changes in case
                    OnModified();
                }
                return;
            }

            // A non-string or unknown anchor makes the name go at the end of the list.
            string s = insertBefore as string;
            int cbinx = IndexOf(s);
            if (cbinx < 0)
            {
                base.Add(fileName);
            }
            else
            {
                base.Insert(cbinx, fileName);
            }

            OnModified();
        }

        public void Insert(int index, string fileName)
        {
            if (string.IsNullOrEmpty(fileName))
                return;

            int ix = IndexOf(fileName);
            if (ix >= 0)
            {
                if (!Util.IsEqualNoCase(this[ix], fileName))
                {
                    this[ix] = fileName;         // this might just be changes in case
                    OnModified();
                }
                return;
            }
            base.Insert(index, fileName);
            OnModified();
        }

        /// <summary>
        /// Only the part after the last directory separator is compared, so "C:\a\x.lsp" and
        /// "x.lsp" resolve to the same index.
        /// </summary>
        public int IndexOf(string fileName)
        {
            if (string.IsNullOrEmpty(fileName))
                return -1;

            for (int i = 0; i < Count; i++)
            {
                string name = this[i];
                if (Util.IsEqualNoCase(System.IO.Path.GetFileName(name), System.IO.Path.GetFileName(fileName)))
                {
                    return i;
                }
            }
            return -1;
        }

        public void Remove(string fileName)
        {
            if (string.IsNullOrEmpty(fileName))
                return;
            int i = IndexOf(fileName);
            if (i > -1)
            {
                RemoveAt(i);
                OnModified();
            }
        }

        /// <summary>
        /// Does nothing when oldFile is not found. Otherwise newFile is stored at that position
        /// without the empty-name and duplicate checks that Add and Insert perform.
        /// </summary>
        public void Replace(string newFile, string oldFile)
        {
            int pos = IndexOf(oldFile);
            if (pos >= 0)
            {
                this[pos] = newFile;
                OnModified();
            }
        }

        public bool Contains(string fileName)
        {
            return IndexOf(fileName) > -1;
        }

        public string GetFileNameByIndex(int index)
        {
            return this[index];
        }
    }
}
