// Stand-in for the feature data access library's managed-wrapper base classes (OSGeo.FDO.Runtime,
// OSGeo.FDO.Common, OSGeo.FDO.Common.Xml): objects that wrap an unmanaged object by address, and the
// collection and XML handler bases built on them.
using System;
using System.Collections;
using System.Collections.Generic;

namespace OSGeo.FDO.Runtime
{
    public abstract class Disposable : IDisposable
    {
        private IntPtr unmanagedObject;
        private bool autoDelete;

        protected Disposable(IntPtr unmanagedPointer, bool autoDelete)
        {
            unmanagedObject = unmanagedPointer;
            this.autoDelete = autoDelete;
        }

        public IntPtr UnmanagedObject { get { return unmanagedObject; } }
        protected bool AutoDelete { get { return autoDelete; } set { autoDelete = value; } }

        public virtual IntPtr GetDisposableObject() { return unmanagedObject; }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        protected virtual void Dispose(bool disposing)
        {
            unmanagedObject = IntPtr.Zero;
        }
    }
}

namespace OSGeo.FDO.Common
{
    /// <summary>Base of the wrapper collections; the stand-in keeps the items itself.</summary>
    public abstract class CollectionBase : Runtime.Disposable, IList
    {
        private readonly List<object> items = new List<object>();

        protected CollectionBase(IntPtr unmanagedPointer, bool autoDelete) : base(unmanagedPointer, autoDelete) { }

        public int Count { get { return items.Count; } }
        protected object GetItem(int index) { return items[index]; }
        protected void SetItem(int index, object value) { items[index] = value; }
        public int Add(object value) { items.Add(value); return items.Count - 1; }
        public bool Contains(object value) { return items.Contains(value); }
        public int IndexOf(object value) { return items.IndexOf(value); }
        public void Insert(int index, object value) { items.Insert(index, value); }
        public void Remove(object value) { items.Remove(value); }
        public void RemoveAt(int index) { items.RemoveAt(index); }
        public void Clear() { items.Clear(); }
        public IEnumerator GetEnumerator() { return items.GetEnumerator(); }

        object IList.this[int index] { get { return items[index]; } set { items[index] = value; } }
        bool IList.IsReadOnly { get { return false; } }
        bool IList.IsFixedSize { get { return false; } }
        object ICollection.SyncRoot { get { return items; } }
        bool ICollection.IsSynchronized { get { return false; } }
        void ICollection.CopyTo(Array array, int index) { ((ICollection)items).CopyTo(array, index); }
    }
}

namespace OSGeo.FDO.Common.Xml
{
    /// <summary>Base of objects read from and written to XML by the library's SAX reader.</summary>
    public abstract class XmlSaxHandler : Runtime.Disposable
    {
        protected XmlSaxHandler(IntPtr unmanagedPointer, bool autoDelete) : base(unmanagedPointer, autoDelete) { }
    }
}
