using System;
using System.Collections;
using System.Collections.Generic;

namespace Renritor.Util
{
    /// <summary>
    /// Makes a collection that owns disposable items: it takes the source's items of the item type
    /// into the given store and disposes those still held when it is disposed. An item taken out of
    /// it (or a Clear) is no longer disposed by it.
    /// </summary>
    public static class DisposableCollectionFactory<T> where T : class, IDisposable
    {
        public static DisposableCollection<T> Create(IEnumerable source, ICollection<T> store, bool isReadOnly)
        {
            if (null == source)
                throw new ArgumentNullException("source");
            if (null == store)
                throw new ArgumentNullException("store");
            foreach (object item in source)
            {
                T typed = item as T;
                if (null != typed)
                    store.Add(typed);
            }
            return new DisposableCollection<T>(store, isReadOnly);
        }
    }

    /// <summary>A collection that disposes the items it still holds when it is disposed.</summary>
    public sealed class DisposableCollection<T> : ICollection<T>, IDisposable where T : class, IDisposable
    {
        private readonly ICollection<T> items;
        private readonly bool isReadOnly;

        internal DisposableCollection(ICollection<T> items, bool isReadOnly)
        {
            this.items = items;
            this.isReadOnly = isReadOnly;
        }

        public int Count { get { return items.Count; } }

        public bool IsReadOnly { get { return isReadOnly; } }

        public void Add(T item) { ThrowIfReadOnly(); items.Add(item); }

        public bool Remove(T item) { ThrowIfReadOnly(); return items.Remove(item); }

        public void Clear() { ThrowIfReadOnly(); items.Clear(); }

        public bool Contains(T item) { return items.Contains(item); }

        public void CopyTo(T[] array, int arrayIndex) { items.CopyTo(array, arrayIndex); }

        public IEnumerator<T> GetEnumerator() { return items.GetEnumerator(); }

        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }

        public void Dispose()
        {
            foreach (T item in items)
                item.Dispose();
            items.Clear();
        }

        private void ThrowIfReadOnly()
        {
            if (isReadOnly)
                throw new NotSupportedException("The collection is read-only.");
        }
    }
}
