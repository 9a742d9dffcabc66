using System.Collections;
using System.Collections.Generic;

namespace Renritor.Collections.Generic
{
    /// <summary>A dictionary whose Put adds a key only where it is not there yet.</summary>
    public class HashMap<TKey, TValue> : Dictionary<TKey, TValue>
    {
        /// <summary>Adds the pair; false (and nothing changed) where the key is there already.</summary>
        public bool Put(TKey key, TValue value)
        {
            if (ContainsKey(key))
                return false;
            Add(key, value);
            return true;
        }

        /// <summary>Gives the key's value in value; value stays as it was where the key is not there.</summary>
        public bool TryGetValue(TKey key, ref TValue value)
        {
            TValue found;
            if (!base.TryGetValue(key, out found))
                return false;
            value = found;
            return true;
        }
    }

    /// <summary>A set whose Put adds an item only where it is not there yet.</summary>
    public class HashSet<T> : ICollection<T>
    {
        private readonly System.Collections.Generic.HashSet<T> items = new System.Collections.Generic.HashSet<T>();

        /// <summary>Adds the item; false where it is there already.</summary>
        public bool Put(T item) { return items.Add(item); }

        public void Add(T item) { items.Add(item); }

        public void Clear() { items.Clear(); }

        public bool Contains(T item) { return items.Contains(item); }

        public void CopyTo(T[] array, int arrayIndex) { items.CopyTo(array, arrayIndex); }

        public bool Remove(T item) { return items.Remove(item); }

        public int Count { get { return items.Count; } }

        public bool IsReadOnly { get { return false; } }

        public IEnumerator<T> GetEnumerator() { return items.GetEnumerator(); }

        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    /// <summary>Makes and fills the value collections of a multi hash map.</summary>
    public interface IContainerManipulator<TValue, TCollection> where TCollection : ICollection<TValue>
    {
        TCollection Create();
    }

    /// <summary>The manipulators of the usual value collections.</summary>
    public static class ContainerManipulators
    {
        public sealed class HashSetManipulator<T> : IContainerManipulator<T, HashSet<T>>
        {
            public static readonly HashSetManipulator<T> Instance = new HashSetManipulator<T>();

            public HashSet<T> Create() { return new HashSet<T>(); }
        }

        public sealed class ListManipulator<T> : IContainerManipulator<T, List<T>>
        {
            public static readonly ListManipulator<T> Instance = new ListManipulator<T>();

            public List<T> Create() { return new List<T>(); }
        }
    }

    /// <summary>A map from a key to a collection of values; a key is kept while it has values.</summary>
    public class MultiHashMap<TKey, TValue, TCollection> : IEnumerable<KeyValuePair<TKey, ICollection<TValue>>>
        where TCollection : ICollection<TValue>
    {
        private readonly Dictionary<TKey, TCollection> map = new Dictionary<TKey, TCollection>();
        private readonly IContainerManipulator<TValue, TCollection> manipulator;

        public MultiHashMap(IContainerManipulator<TValue, TCollection> manipulator)
        {
            this.manipulator = manipulator;
        }

        /// <summary>The key's values; null where the key has none.</summary>
        public ICollection<TValue> this[TKey key]
        {
            get
            {
                TCollection values;
                return map.TryGetValue(key, out values) ? (ICollection<TValue>)values : null;
            }
        }

        public ICollection<TKey> Keys { get { return map.Keys; } }

        public int Count { get { return map.Count; } }

        public void Add(TKey key, TValue value)
        {
            TCollection values;
            if (!map.TryGetValue(key, out values))
                map.Add(key, values = manipulator.Create());
            values.Add(value);
        }

        public bool ContainsKey(TKey key) { return map.ContainsKey(key); }

        /// <summary>Adds the value to the key's values.</summary>
        public void PutValue(TKey key, TValue value) { Add(key, value); }

        /// <summary>Adds the values to the key's values (none added makes no key).</summary>
        public void PutValues(TKey key, IEnumerable<TValue> values)
        {
            if (null == values)
                return;
            foreach (TValue value in values)
                Add(key, value);
        }

        public bool RemoveValue(TKey key, TValue value) { return DeleteValue(key, value); }

        public bool ContainsValue(TKey key, TValue value)
        {
            TCollection values;
            return map.TryGetValue(key, out values) && values.Contains(value);
        }

        /// <summary>Gives the key's values in values; values stays as it was where the key has none.</summary>
        public bool TryGetValue(TKey key, ref ICollection<TValue> values)
        {
            TCollection found;
            if (!map.TryGetValue(key, out found))
                return false;
            values = found;
            return true;
        }

        /// <summary>Removes one value of the key; the key goes with its last value.</summary>
        public bool DeleteValue(TKey key, TValue value)
        {
            TCollection values;
            if (!map.TryGetValue(key, out values) || !values.Remove(value))
                return false;
            if (values.Count == 0)
                map.Remove(key);
            return true;
        }

        public bool Remove(TKey key) { return map.Remove(key); }

        public void Clear() { map.Clear(); }

        public IEnumerator<KeyValuePair<TKey, ICollection<TValue>>> GetEnumerator()
        {
            foreach (KeyValuePair<TKey, TCollection> pair in map)
                yield return new KeyValuePair<TKey, ICollection<TValue>>(pair.Key, pair.Value);
        }

        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }
}
